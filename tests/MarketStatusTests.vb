Imports System.IO
Imports Xunit

''' <summary>
''' Order statuses sent to the marketplaces through the Lengow web service stand-in, which the
''' README's test command starts at the address of App.config.
''' </summary>
Public Class MarketStatusTests

    ''' <summary>
    ''' StartHost returns at once after its first call, so every test instance can call it while the
    ''' library is set up only once per run.
    ''' </summary>
    Public Sub New()
        StartHost()
    End Sub

    ''' <summary>
    ''' Each order gets a fresh 12-character command id so tests never act on the same order. The
    ''' tracking number defaults to a non-empty value; ErrorAnswerOfTheServiceIsReported passes an
    ''' empty one to draw an error.
    ''' </summary>
    Private Shared Function Order(market As defs.MarketEnum, status As defs.StatusEnum, Optional tracking As String = "8R00112233") As MS_TicketCmdInfo
        Return New MS_TicketCmdInfo With {.cmdId = NewId(), .idFlux = "4455", .marketplace = market, .status = status, .tracking = tracking}
    End Function

    ''' <summary>
    ''' Clearing result first stops an assertion from passing on a value left by an earlier call
    ''' that shared the variable.
    ''' </summary>
    Private Shared Function Send(cmd As MS_TicketCmdInfo, ByRef result As String) As Boolean
        result = Nothing
        Return cStatusMgr.ChangeMarketStatus(cmd, result)
    End Function

    <Fact>
    Public Sub AcceptedOrderComesBackAccepted()
        Dim result As String = Nothing
        ' Created is accepted for LaRedoute, yet the same status is refused for Amazon in
        ' UnsupportedStatusIsRefusedWithAMessage, so which statuses count depends on the
        ' marketplace.
        Assert.True(Send(Order(defs.MarketEnum.LaRedoute, defs.StatusEnum.Created), result))
        Assert.Equal("Statut renvoyé: accepted", result)
        Assert.True(Send(Order(defs.MarketEnum.Amazon, defs.StatusEnum.ReadyToPrepare), result))
        Assert.Equal("Statut renvoyé: accepted", result)
    End Sub

    <Fact>
    Public Sub ShippedOrderWithTrackingComesBackShipped()
        Dim result As String = Nothing
        ' A shipped order with tracking is answered "shipped" by each of these four marketplaces.
        ' RueDuCommerce is not among them.
        For Each market In {defs.MarketEnum.LaRedoute, defs.MarketEnum.cDiscount, defs.MarketEnum.Amazon, defs.MarketEnum.PriceMinister}
            Assert.True(Send(Order(market, defs.StatusEnum.Shipped), result))
            Assert.Equal("Statut renvoyé: shipped", result)
        Next
    End Sub

    <Fact>
    Public Sub CanceledCDiscountOrderNeedsNoRequest()
        Dim result As String = Nothing
        ' A canceled cDiscount order succeeds with an empty result, the only case here with no
        ' status text.
        Assert.True(Send(Order(defs.MarketEnum.cDiscount, defs.StatusEnum.Canceled), result))
        Assert.Equal("", result)
    End Sub

    <Fact>
    Public Sub UnsupportedStatusIsRefusedWithAMessage()
        ' The refusal goes through SyvozaMessage.Show, which writes to the console, so Console.Out
        ' is swapped for a StringWriter to capture it. The Finally block puts the original writer
        ' back even when the assertion fails.
        Dim shown As New StringWriter(), console As TextWriter = System.Console.Out
        Dim result As String = Nothing
        System.Console.SetOut(shown)
        Try
            Assert.False(Send(Order(defs.MarketEnum.Amazon, defs.StatusEnum.Created), result))
        Finally
            System.Console.SetOut(console)
        End Try
        ' The number in the message is the integer value of StatusEnum.Created, and the caption is
        ' Lengow.
        Assert.Equal("Statut 2 non pris en charge !", result)
        Assert.Contains("[Lengow] Statut 2 non pris en charge !", shown.ToString())
    End Sub

    <Fact>
    Public Sub ErrorAnswerOfTheServiceIsReported()
        Dim result As String = Nothing
        ' The empty third argument is the tracking number. The service's error text comes back
        ' after "Erreur: " and the call returns False.
        Assert.False(Send(Order(defs.MarketEnum.LaRedoute, defs.StatusEnum.Shipped, ""), result))
        Assert.Equal("Erreur: empty tracking number", result)
    End Sub

    <Fact>
    Public Sub UnreachableServiceIsReportedAsAnException()
        ' MySettings.Default is shared by all tests, so the URL is saved and restored in Finally;
        ' otherwise later tests would keep calling the bad address.
        Dim settings As Global.extLengowProcess.My.MySettings = Global.extLengowProcess.My.MySettings.Default
        Dim url As String = settings.LengowUrl
        Dim result As String = Nothing
        ' The value keeps the setting's three placeholders but points at a local port the test
        ' expects not to answer. The failure comes back as text starting with "Exception: ".
        settings("LengowUrl") = "http://127.0.0.1:9/wsdl/{0}/{1}/{2}/"
        Try
            Assert.False(Send(Order(defs.MarketEnum.LaRedoute, defs.StatusEnum.Created), result))
        Finally
            settings("LengowUrl") = url
        End Try
        Assert.StartsWith("Exception: ", result)
    End Sub

    <Fact>
    Public Sub RejectedOrderIsRefusedThenClosed()
        ' RejectCmd takes the marketplace info found by name plus the flux and command ids, not
        ' the order object. A later status change for that order is then answered with an error,
        ' so the refusal stays on the service's side.
        Dim cmd As MS_TicketCmdInfo = Order(defs.MarketEnum.PriceMinister, defs.StatusEnum.ReadyToPrepare)
        Dim result As String = Nothing
        Assert.True(cStatusMgr.RejectCmd(defs.GetMarketInfo("PriceMinister"), cmd.idFlux, cmd.cmdId, result))
        Assert.Equal("Statut renvoyé: refused", result)
        Assert.False(Send(cmd, result))
        Assert.Equal("Erreur: order already refused", result)
    End Sub

End Class
