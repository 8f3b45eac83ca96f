' A short example of the host program's part (the point-of-sale program that loads the library is
' not in this repository): its start-up, then one marketplace notification given as arguments.
Imports extLengowProcess

Module Program

    ''' <summary>
    ''' Main returns 1 when there are fewer than four arguments or the marketplace name is unknown,
    ''' and 0 otherwise, whichever branch is taken below.
    ''' </summary>
    Function Main(args As String()) As Integer
        If args.Length < 4 Then
            Console.WriteLine("usage: Example <marketplace name> <idFlux> <order id> <marketplace status text>")
            Return 1
        End If
        ' This runs first, with the host's connection string, before any defs lookup or data
        ' context below uses the library's data.
        defs.InitLengowData(Syvoza.slConnect.gDBConfigMgr.cxString)

        Dim market As defs.cMarketInfo = defs.GetMarketInfo(args(0))
        If market Is Nothing Then
            Console.WriteLine("Marketplace inconnue: " & args(0))
            Return 1
        End If
        ' The marketplace's own status text is mapped to the internal StatusEnum, and the mapping
        ' depends on the marketplace id.
        Dim status As defs.StatusEnum = cStatusMgr.GetSatus(args(3), market.marketId)
        Console.WriteLine(market.marketName & " " & args(3) & " -> " & status.ToString())

        ' When ChangeInternalStatus returns True, the order row is read back to show what was
        ' stored. Otherwise the order is treated as unknown and refused through RejectCmd, and
        ' result is printed after that call.
        If cStatusMgr.ChangeInternalStatus(args(2), status, args(3)) Then
            Using dc As New dcLengowDataContext(defs.cxString)
                ' First throws InvalidOperationException if no MS_TicketCmdInfo row has this
                ' cmdId.
                Dim cmd As MS_TicketCmdInfo = dc.MS_TicketCmdInfos.First(Function(c) c.cmdId = args(2))
                Console.WriteLine("Commande " & cmd.cmdId & " (ticket " & cmd.idTicket & ") enregistrée: status " & cmd.status & ", statusStr " & cmd.statusStr)
            End Using
        Else
            Dim result As String = Nothing
            Dim sent As Boolean = cStatusMgr.RejectCmd(market, args(1), args(2), result)
            Console.WriteLine("Commande " & args(2) & " inconnue, refusée: " & sent & " " & result)
        End If
        Return 0
    End Function

End Module
