Imports System.Globalization
Imports System.Threading
Imports Xunit

''' <summary>Amounts, status texts and the status kept on a stored order.</summary>
Public Class StatusTests

    <Fact>
    Public Sub GetDecReadsADotUnderTheHostsCommaCulture()
        ' The thread's culture is saved and restored in Finally so French formatting does not leak
        ' into other tests on the same thread.
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            ' fr-FR uses a comma as decimal separator, so a parse under the current culture would
            ' misread "12.50". GetDec must read the dot as the decimal point whatever the culture.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
            Assert.Equal(12.5D, defs.GetDec("12.50"))
            Assert.Equal(-3D, defs.GetDec("-3"))
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub GetSatusTranslatesEachMarketplacesText()
        ' Each marketplace has its own words: "PAYMENTREFUSED" from cDiscount means ToCancel,
        ' "New" from Amazon means ToCreate. A text the marketplace does not map, like Amazon's
        ' "shipped", gives NoStatus.
        Assert.Equal(defs.StatusEnum.ToShip, cStatusMgr.GetSatus("ToShip", defs.MarketEnum.LaRedoute))
        Assert.Equal(defs.StatusEnum.ToCancel, cStatusMgr.GetSatus("PAYMENTREFUSED", defs.MarketEnum.cDiscount))
        Assert.Equal(defs.StatusEnum.ToCreate, cStatusMgr.GetSatus("New", defs.MarketEnum.Amazon))
        Assert.Equal(defs.StatusEnum.NoAction, cStatusMgr.GetSatus("processing", defs.MarketEnum.RueDuCommerce))
        Assert.Equal(defs.StatusEnum.NoAction, cStatusMgr.GetSatus("AcceptSale", defs.MarketEnum.PriceMinister))
        Assert.Equal(defs.StatusEnum.NoStatus, cStatusMgr.GetSatus("shipped", defs.MarketEnum.Amazon))
        ' An integer cast to MarketEnum that matches no marketplace in GetSatus yields
        ' NoMarketPlace.
        Assert.Equal(defs.StatusEnum.NoMarketPlace, cStatusMgr.GetSatus("new", CType(9, defs.MarketEnum)))
    End Sub

    <Fact>
    Public Sub ChangeInternalStatusRecordsTheStatusOfAStoredOrder()
        StartHost()
        Dim cmdId As String = NewId()
        Using dc As New dcLengowDataContext(defs.cxString)
            ' The row is inserted directly with a random idTicket from a high range, so repeated
            ' runs are unlikely to clash on that key.
            dc.MS_TicketCmdInfos.InsertOnSubmit(New MS_TicketCmdInfo With {.idTicket = New Random().Next(1000000, Integer.MaxValue), .cmdId = cmdId, .marketplace = defs.MarketEnum.cDiscount, .status = defs.StatusEnum.ToCreate})
            dc.SubmitChanges()
        End Using

        Assert.True(cStatusMgr.ChangeInternalStatus(cmdId, defs.StatusEnum.Shipped, "Shipped"))
        ' After this NoStatus call the stored status is still Shipped while statusStr takes the
        ' new text. NoStatus therefore leaves the numeric status as it was.
        Assert.True(cStatusMgr.ChangeInternalStatus(cmdId, defs.StatusEnum.NoStatus, "RefusedNoShipment"))
        ' An unknown command id makes the call return False rather than throw.
        Assert.False(cStatusMgr.ChangeInternalStatus("unknown-" & cmdId, defs.StatusEnum.Shipped, "Shipped"))

        Using dc As New dcLengowDataContext(defs.cxString)
            Dim stored As MS_TicketCmdInfo = dc.MS_TicketCmdInfos.Single(Function(c) c.cmdId = cmdId)
            ' status is stored as an Integer, hence the CInt on the enum value.
            Assert.Equal(CInt(defs.StatusEnum.Shipped), stored.status)
            Assert.Equal("RefusedNoShipment", stored.statusStr)
        End Using
    End Sub

End Class
