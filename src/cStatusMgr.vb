' Maps marketplace order statuses onto the application's status enum, pushes status changes back
' to a marketplace through a configured web service, and records status changes in the order
' table. ChangeMarketStatus and RejectCmd each build a request URL from a settings template filled
' with the market URL, feed id and order id, then append an action file name. Both hand that URL
' to SendStatusToMarket, which loads the XML reply and turns it into a Boolean plus a message in
' the ByRef result string. ChangeInternalStatus writes the outcome to the order row on its own,
' through a short-lived data context.
Imports System.Xml
Imports System.Data.Linq
Imports Syvoza


Public Class cStatusMgr
    ''' <summary>
    ''' Translates a raw status string for the given market into the application's status, using a
    ''' separate table per market; a status text means different things on different markets.
    ''' </summary>
    Public Shared Function GetSatus(ByVal status As String, ByVal market As defs.MarketEnum) As defs.StatusEnum

        Select Case market
            Case defs.MarketEnum.LaRedoute

                ' ToLower makes the match case-insensitive, so "Shipped" becomes "shipped" and
                ' maps to Shipped.
                Select Case status.ToLower
                    Case "created"
                        Return defs.StatusEnum.ToCreate

                    Case "toship"
                        Return defs.StatusEnum.ToShip

                    Case "tocancel"
                        Return defs.StatusEnum.ToCancel

                    ' Statuses that need no local action collapse to NoAction, so callers cannot
                    ' tell them apart from the return value.
                    Case "accepted"
                        Return defs.StatusEnum.NoAction

                    Case "shipped"
                        Return defs.StatusEnum.Shipped

                    Case "cancelled"
                        Return defs.StatusEnum.NoAction

                    Case "refused"
                        Return defs.StatusEnum.NoAction

                    Case "torefund"
                        Return defs.StatusEnum.NoAction

                    Case "refunded"
                        Return defs.StatusEnum.NoAction

                    Case "notrefunded"
                        Return defs.StatusEnum.NoAction

                End Select

            Case defs.MarketEnum.cDiscount

                Select Case status.ToLower
                    Case "cancelledbycustomer"
                        Return defs.StatusEnum.ToCancel

                    Case "waitingforselleracceptation"
                        Return defs.StatusEnum.ToCreate

                    Case "validatedfianet"
                        Return defs.StatusEnum.NoAction

                    Case "acceptedbyseller"
                        Return defs.StatusEnum.NoAction

                    Case "paymentinprogress"
                        Return defs.StatusEnum.NoAction

                    Case "waitingforshipmentacceptation"
                        Return defs.StatusEnum.ToShip

                    Case "shipped"
                        Return defs.StatusEnum.Shipped

                    Case "refusedbyseller"
                        Return defs.StatusEnum.NoAction

                    Case "automaticcancellation"
                        Return defs.StatusEnum.ToCancel

                    Case "paymentrefused"
                        Return defs.StatusEnum.ToCancel

                    Case "shipmentrefusedbyseller"
                        Return defs.StatusEnum.NoAction

                    Case "refusednoshipment"
                        Return defs.StatusEnum.NoAction
                End Select

            Case defs.MarketEnum.Amazon
                Select Case status.ToLower
                    Case "new"
                        Return defs.StatusEnum.ToCreate
                    Case "canceled"
                        Return defs.StatusEnum.NoAction
                    Case "accepted"
                        Return defs.StatusEnum.NoAction
                    Case "accept"
                        Return defs.StatusEnum.NoAction
                End Select

            Case defs.MarketEnum.RueDuCommerce
                Select Case status.ToLower
                    Case "new"
                        Return defs.StatusEnum.ToCreate
                    Case "canceled"
                        Return defs.StatusEnum.NoAction
                    Case "shipped"
                        Return defs.StatusEnum.NoAction
                    Case "processing"
                        Return defs.StatusEnum.NoAction
                End Select

            Case defs.MarketEnum.PriceMinister
                Select Case status.ToLower
                    Case "new"
                        Return defs.StatusEnum.ToCreate
                    Case "refusesale"
                        Return defs.StatusEnum.NoAction
                    Case "acceptsale"
                        Return defs.StatusEnum.NoAction
                    Case "accept"
                        Return defs.StatusEnum.NoAction
                End Select

            ' A market with no table returns NoMarketPlace, which is distinct from NoStatus below.
            Case Else
                Return defs.StatusEnum.NoMarketPlace
        End Select

        ' Reached when the market is known but its table does not list the status text; for
        ' example "shipped" on the Amazon branch is not listed, so it returns NoStatus.
        Return defs.StatusEnum.NoStatus

    End Function

    ''' <summary>
    ''' Chooses the remote action for the order's current status and market, then sends it. It
    ''' returns True with an empty result when the state needs no remote call. It returns False and
    ''' shows a message box when the market or status is not handled.
    ''' </summary>
    Public Shared Function ChangeMarketStatus(ByVal cmd As MS_TicketCmdInfo, ByRef result As String) As Boolean
        ' Construction de l'URL pour retour statut
        Dim theUrl As String
        ' The market info is looked up before the market Select, because both the URL template and
        ' the unsupported-market message use it.
        Dim market As defs.cMarketInfo = defs.Markets(cmd.marketplace)

        'https://wsdl.lengow.com/wsdl/marketplace/idFlux/idCommandeMarketplace
        theUrl = String.Format(My.Settings.LengowUrl, market.marketURL, cmd.idFlux, cmd.cmdId)

        ' Each branch uses the same convention: it appends an action file name to send a request,
        ' sets Nothing when the status is not supported, or sets "" when the state needs no remote
        ' call.
        Select Case cmd.marketplace
            Case defs.MarketEnum.LaRedoute
                Select Case cmd.status
                    Case defs.StatusEnum.Created
                        theUrl = theUrl & "acceptOrder.xml"
                    Case defs.StatusEnum.Canceled
                        theUrl = theUrl & "cancelOrder.xml"
                    Case defs.StatusEnum.Shipped
                        ' The tracking number fills both {0} slots, so tracking "ABC" yields
                        ' TrackingColis=ABC and the same value inside the embedded tracking query.
                        theUrl = theUrl & String.Format("shippedOrder.xml?TrackingColis={0}&transporteur=LaPoste&url='http://www.coliposte.fr/particulier/suivi_particulier.jsp?colispart={0}'", cmd.tracking)
                    Case defs.StatusEnum.AskRefund
                        theUrl = theUrl & "refundOrder.xml"
                    Case defs.StatusEnum.NotShipped
                        theUrl = theUrl & "refundOrder.xml"
                    Case Else
                        theUrl = Nothing
                End Select

            Case defs.MarketEnum.cDiscount
                Select Case cmd.status
                    Case defs.StatusEnum.Created
                        theUrl = theUrl & "acceptOrder.xml"
                    Case defs.StatusEnum.Shipped
                        theUrl = theUrl & String.Format("shippedOrder.xml?TrackingColis={0}&transporteur=LaPoste&url='http://www.coliposte.fr/particulier/suivi_particulier.jsp?colispart={0}'", cmd.tracking)
                    Case defs.StatusEnum.NotShipped
                        theUrl = theUrl & "refuseShipment.xml"
                    Case defs.StatusEnum.Canceled
                        ' Cancellation on this market is treated as already done, so the empty URL
                        ' makes the method return True without any request.
                        theUrl = ""
                    Case defs.StatusEnum.AskRefund
                        theUrl = Nothing
                    Case Else
                        theUrl = Nothing
                End Select

            Case defs.MarketEnum.Amazon
                Select Case cmd.status
                    Case defs.StatusEnum.ReadyToPrepare
                        theUrl = theUrl & "accept.xml"
                    Case defs.StatusEnum.Shipped
                        theUrl = theUrl & String.Format("acceptOrder.xml?colis_idTracking={0}&transporteur=LaPoste&url='http://www.coliposte.fr/particulier/suivi_particulier.jsp?colispart={0}'", cmd.tracking)
                    Case defs.StatusEnum.NotShipped
                        theUrl = theUrl & "refuseOrder.xml"
                    Case defs.StatusEnum.Canceled
                        theUrl = ""
                    Case defs.StatusEnum.AskRefund
                        theUrl = Nothing
                    Case Else
                        theUrl = Nothing
                End Select

            Case defs.MarketEnum.RueDuCommerce
                Select Case cmd.status
                    Case defs.StatusEnum.ReadyToPrepare
                        theUrl = theUrl & "acceptOrder.xml"
                    Case defs.StatusEnum.Shipped
                        theUrl = theUrl & String.Format("shippedOrder.xml?TrackingColis={0}&transporteur=LaPoste&url='http://www.coliposte.fr/particulier/suivi_particulier.jsp?colispart={0}'", cmd.tracking)
                    Case defs.StatusEnum.NotShipped
                        theUrl = theUrl & "refuseOrder.xml"
                    Case defs.StatusEnum.Canceled
                        theUrl = ""
                    Case defs.StatusEnum.AskRefund
                        theUrl = Nothing
                    Case Else
                        theUrl = Nothing
                End Select

            Case defs.MarketEnum.PriceMinister
                Select Case cmd.status
                    Case defs.StatusEnum.ReadyToPrepare
                        theUrl = theUrl & "accept.xml"
                    Case defs.StatusEnum.Shipped
                        ' This branch sends only the tracking number, with no carrier or tracking
                        ' URL.
                        theUrl = theUrl & String.Format("acceptOrder.xml?TrackingColis={0}", cmd.tracking)
                    Case defs.StatusEnum.NotShipped
                        theUrl = theUrl & "refuseOrder.xml"
                    Case defs.StatusEnum.Canceled
                        theUrl = ""
                    Case defs.StatusEnum.AskRefund
                        theUrl = Nothing
                    Case Else
                        theUrl = Nothing
                End Select

            ' An unhandled market leaves the function here, before any URL check, so nothing is
            ' sent.
            Case Else
                Syvoza.slTools.SyvozaMessage.Show("Marketplace " & market.marketName & " non pris en charge !", "Lengow")
                result = "Marketplace " & market.marketName & " non pris en charge !"
                Return False
        End Select

        ' Nothing means unsupported and returns False, "" means nothing to do and returns True,
        ' and any other value is sent.
        If theUrl Is Nothing Then
            Syvoza.slTools.SyvozaMessage.Show("Statut " & cmd.status & " non pris en charge !", "Lengow")
            result = "Statut " & cmd.status & " non pris en charge !"
            Return False
        ElseIf theUrl = "" Then
            result = ""
            Return True
        Else
            Return SendStatusToMarket(theUrl, result)
        End If

    End Function

    ''' <summary>
    ''' Builds the refuse-order URL for an order and sends it. For a market id outside the listed
    ''' ones, the base URL is sent with no action file appended.
    ''' </summary>
    Public Shared Function RejectCmd(ByVal market As defs.cMarketInfo, ByVal idFlux As String, ByVal idCmd As String, ByRef result As String) As Boolean
        Dim theUrl As String

        'https://wsdl.lengow.com/wsdl/marketplace/idFlux/idCommandeMarketplace
        theUrl = String.Format(My.Settings.LengowUrl, market.marketURL, idFlux, idCmd)

        Select Case market.marketId
            Case defs.MarketEnum.LaRedoute, defs.MarketEnum.cDiscount, defs.MarketEnum.Amazon, defs.MarketEnum.RueDuCommerce, defs.MarketEnum.PriceMinister
                theUrl = theUrl & "refuseOrder.xml"
        End Select

        Return SendStatusToMarket(theUrl, result)

    End Function


    ''' <summary>
    ''' Calls the built URL and reads its XML reply. It returns False if the reply contains an error
    ''' element or the call throws, and True otherwise.
    ''' </summary>
    Private Shared Function SendStatusToMarket(ByVal theUrl As String, ByRef result As String) As Boolean
        ' Lancement du traitement avec récupération du résultats
        Try
            Dim xPage As XDocument
            Dim errorElements As IEnumerable(Of XElement)
            Dim theStatus As String

            ' XDocument.Load both fetches and parses the URL, so network and XML failures both
            ' land in the Catch.
            xPage = XDocument.Load(theUrl)

            ' The descendant axis finds error elements at any depth. The Value extension gives the
            ' first one's text, or Nothing when there is none, so even an empty error element
            ' makes the call fail.
            errorElements = xPage...<error>
            If (Not errorElements.Value Is Nothing) Then
                result = "Erreur: " & errorElements.Value
                Return False
            End If

            ' A status element is optional and both paths return True; result is written only when
            ' status text is present, otherwise it keeps whatever the caller passed in.
            theStatus = xPage...<status>.Value
            If Not String.IsNullOrEmpty(theStatus) Then
                result = "Statut renvoyé: " & theStatus
                Return True
            Else
                Return True
            End If


        Catch ex As Exception
            ' Every exception is turned into False with the full exception text, so callers never
            ' see it thrown.
            result = "Exception: " & ex.ToString
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Updates the stored status and raw market status of one order row, looked up by cmdId, and
    ''' returns False when no row matches.
    ''' </summary>
    Public Shared Function ChangeInternalStatus(ByVal cmdId As String, ByVal syvozaStatus As defs.StatusEnum, ByVal marketStatus As String) As Boolean
        Using dc As New dcLengowDataContext(slConnect.gDBConfigMgr.cxString)
            Dim current As MS_TicketCmdInfo

            current = dc.MS_TicketCmdInfos.FirstOrDefault( _
                                Function(f) f.cmdId = cmdId _
            )

            If current Is Nothing Then
                Return False
            End If

            ' NoStatus acts as "leave unchanged", so a NoStatus from GetSatus keeps the stored
            ' status while statusStr can still be updated; a Nothing marketStatus likewise keeps
            ' statusStr.
            If syvozaStatus <> defs.StatusEnum.NoStatus Then current.status = syvozaStatus
            If Not marketStatus Is Nothing Then current.statusStr = marketStatus
            ' Only changes tracked on the entity fetched from this context are written. If neither
            ' field was set, nothing changes.
            dc.SubmitChanges()

            Return True
        End Using

    End Function


End Class
