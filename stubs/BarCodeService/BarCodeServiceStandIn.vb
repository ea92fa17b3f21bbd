' Stand-in for the Norrimex order web service (BarCodeService.asmx), which can't be had: a small
' server on this machine that answers SOAP 1.1 document/literal requests in the
' http://tempuri.org/ namespace for the operations the program calls (NewOrderCode, NewOrderItem,
' AddressForFinishedOrder). It keeps the orders in memory and prints each order and item as it
' takes them.
'     mono BarCodeService.exe [prefix]      the prefix defaults to http://localhost:8089/
' FINISHED_ORDER_BASE sets the base of the finished-order address it answers (by default
' http://localhost:8089/FinishedOrder.aspx), so that a run here can put the browser stand-in in
' front of it.
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Xml.Linq

Public Module BarCodeServiceStandIn
    Public Class Order
        Public Key As String
        Public ReadOnly Items As New List(Of KeyValuePair(Of String, Integer))
    End Class

    ''' <summary>The orders taken, by order code.</summary>
    Public ReadOnly Orders As New Dictionary(Of String, Order)

    Private ReadOnly soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private ReadOnly tempuri As XNamespace = "http://tempuri.org/"
    Private lastOrderCode As Integer = 1000

    Public Sub Main(ByVal args As String())
        Dim prefix As String = If(args.Length > 0, args(0), "http://localhost:8089/")
        Start(prefix)
        Console.WriteLine("BarCodeService stand-in listening on " & prefix)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>Starts answering requests on the prefix in the background.</summary>
    Public Function Start(ByVal prefix As String) As HttpListener
        Dim listener As New HttpListener
        listener.Prefixes.Add(prefix)
        listener.Start()
        Dim server As New Thread(Sub() Serve(listener)) With {.IsBackground = True}
        server.Start()
        Return listener
    End Function

    Private Sub Serve(ByVal listener As HttpListener)
        Do
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception
                Return ' the listener was stopped
            End Try

            Dim body As XElement
            Try
                Dim operation As XElement = XDocument.Load(context.Request.InputStream).Root.Element(soap + "Body").Elements().First()
                Dim name As String = operation.Name.LocalName
                Dim result As String = Answer(name, Function(parameter) CStr(operation.Element(tempuri + parameter)))
                body = New XElement(tempuri + (name & "Response"), New XElement(tempuri + (name & "Result"), result))
            Catch ex As Exception
                context.Response.StatusCode = 500
                body = New XElement(soap + "Fault", New XElement("faultcode", "soap:Client"), New XElement("faultstring", ex.Message))
            End Try

            Dim envelope As New XElement(soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", soap.NamespaceName), New XElement(soap + "Body", body))
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(envelope.ToString(SaveOptions.DisableFormatting))
            context.Response.ContentType = "text/xml; charset=utf-8"
            context.Response.ContentLength64 = bytes.Length
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Loop
    End Sub

    ''' <summary>Carries out one operation; parameter gives a request parameter's value.</summary>
    Private Function Answer(ByVal operation As String, ByVal parameter As Func(Of String, String)) As String
        Dim key As String = If(parameter("OrderKey"), "")
        SyncLock Orders
            Select Case operation
                Case "NewOrderCode"
                    lastOrderCode += 1
                    Dim code As String = lastOrderCode.ToString()
                    Orders(code) = New Order With {.Key = key}
                    Console.WriteLine("Order " & code & " for key '" & key & "'")
                    Return code

                Case "NewOrderItem"
                    Dim code As String = parameter("OrderCode")
                    Dim order As Order = Nothing
                    If code Is Nothing OrElse Not Orders.TryGetValue(code, order) Then Return "No order " & code & " was issued"
                    If order.Key <> key Then Return "Order " & code & " belongs to another key"
                    Dim quantity As Integer = CInt(parameter("Quantity"))
                    If quantity < 1 Then Return "Quantity " & quantity & " is below 1"
                    order.Items.Add(New KeyValuePair(Of String, Integer)(parameter("BarCode"), quantity))
                    Console.WriteLine("Order " & code & ": " & quantity & " x " & parameter("BarCode"))
                    Return "Added"

                Case "AddressForFinishedOrder"
                    Dim address As String = If(Environment.GetEnvironmentVariable("FINISHED_ORDER_BASE"), "http://localhost:8089/FinishedOrder.aspx")
                    Return address & "?order=" & Uri.EscapeDataString(parameter("EncryptedOrderCode"))

                Case Else
                    Throw New InvalidOperationException("Unknown operation " & operation)
            End Select
        End SyncLock
    End Function
End Module
