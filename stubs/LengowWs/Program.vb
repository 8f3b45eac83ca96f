' Stand-in for the Lengow web service, which cannot be reached from here (see README). It does the
' service's part for the requests that cStatusMgr sends,
' GET …/<marketplace>/<idFlux>/<orderId>/<action>.xml?…, on 127.0.0.1 at the port given as its
' argument, keeps each order's state in memory and answers XML: a status element with the order's
' new state, or an error element with the reason.
Imports System.Collections.Specialized
Imports System.Net

Module Program

    Private Class Order
        Public State As String
        Public Tracking As String
    End Class

    Private ReadOnly Orders As New Dictionary(Of String, Order)

    Sub Main(args As String())
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("Lengow web service stand-in on http://127.0.0.1:" & args(0) & "/")
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim body() As Byte = Text.Encoding.UTF8.GetBytes(Answer(context.Request.Url.AbsolutePath, context.Request.QueryString).ToString())
            context.Response.ContentType = "text/xml; charset=utf-8"
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        Loop
    End Sub

    Function Answer(path As String, query As NameValueCollection) As XElement
        Dim parts() As String = path.Trim("/"c).Split("/"c)
        If parts.Length < 4 Then Return Failure("unknown request " & path)
        Dim key As String = String.Join("/", parts, parts.Length - 4, 3)
        Dim action As String = parts(parts.Length - 1)
        Dim tracking As String = If(query("TrackingColis"), query("colis_idTracking"))
        Dim order As Order = Nothing
        If Not Orders.TryGetValue(key, order) Then order = New Order()
        If order.State = "refused" OrElse order.State = "cancelled" Then Return Failure("order already " & order.State)
        If tracking = "" AndAlso tracking IsNot Nothing Then Return Failure("empty tracking number")
        Dim state As String
        Select Case action
            Case "accept.xml", "acceptOrder.xml"
                state = If(tracking Is Nothing, "accepted", "shipped")
            Case "shippedOrder.xml"
                state = "shipped"
            Case "cancelOrder.xml"
                state = "cancelled"
            Case "refundOrder.xml"
                state = "refunded"
            Case "refuseOrder.xml", "refuseShipment.xml"
                state = "refused"
            Case Else
                Return Failure("unknown action " & action)
        End Select
        order.State = state
        If tracking IsNot Nothing Then order.Tracking = tracking
        Orders(key) = order
        Return <lengow><status><%= state %></status></lengow>
    End Function

    Private Function Failure(reason As String) As XElement
        Return <lengow><error><%= reason %></error></lengow>
    End Function

End Module
