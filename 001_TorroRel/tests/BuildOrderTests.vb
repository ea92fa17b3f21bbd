Imports System.IO
Imports System.Reflection

' frmBuildOrder through its own events, with the order web service stand-in (stubs/BarCodeService)
' on the address My.MySettings points at and the browser stand-in in front of its finished-order page.
Public Class BuildOrderTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a fresh instance for each test, so the listener starts once per test, and
    ''' Dispose must close it before the next test can take port 8089.
    ''' </summary>
    ReadOnly service As Net.HttpListener = BarCodeService.BarCodeServiceStandIn.Start("http://localhost:8089/")
    ''' <summary>
    ''' Only a name: the file appears once browser.sh records an address, and OpenedAddress waits up
    ''' to ten seconds for it.
    ''' </summary>
    ReadOnly browserLog As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ReadOnly form As New frmBuildOrder

    Public Sub New()
        Environment.SetEnvironmentVariable("BROWSER_STUB_LOG", browserLog)
        ' The finished-order address that the service answers then begins with browser.sh, so
        ' opening that address runs the script.
        Environment.SetEnvironmentVariable("FINISHED_ORDER_BASE", BehindBrowser("http://localhost:8089/FinishedOrder.aspx"))
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        service.Close()
        File.Delete(browserLog)
    End Sub

    ''' <summary>Types the code as the keyboard-wedge scanner does and lets the form's timer take it.</summary>
    Private Sub Scan(ParamArray codes As String())
        ' OnKeyPress is protected on Control, so reflection is used to feed characters through the
        ' form's own key handling.
        Dim onKeyPress As MethodInfo = GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance)
        For Each code As String In codes
            For Each c As Char In code & vbCr
                onKeyPress.Invoke(form, {New KeyPressEventArgs(c)})
            Next
            ' Each code ends with a carriage return, and timeOrder switching off marks that the
            ' form has taken the code.
            PumpUntil(Function() Not form.timeOrder.Enabled)
        Next
    End Sub

    Private Function Grid() As String()
        Return Enumerable.Range(0, form.dgOrder.Rows.Count).Select(Function(row) CStr(form.dgOrder.Item(0, row).Value & " x " & form.dgOrder.Item(1, row).Value)).ToArray()
    End Function

    Private Function NewOrderItems(ByVal ordersBefore As Integer) As String()
        ' Orders keeps growing across tests, so its count is compared with the count taken before
        ' this test.
        Assert.Equal(ordersBefore + 1, BarCodeService.BarCodeServiceStandIn.Orders.Count)
        Dim order = BarCodeService.BarCodeServiceStandIn.Orders.Last()
        Return order.Value.Items.Select(Function(item) item.Key & " x " & item.Value).ToArray()
    End Function

    <Fact>
    Public Sub SendingTheScannedOrderCreatesItAndOpensTheFinishedOrder()
        Dim ordersBefore As Integer = BarCodeService.BarCodeServiceStandIn.Orders.Count
        ' QTY3 sets the quantity of the barcode scanned just before it, so 4006381333931 ends at 3
        ' and 501 stays at 1.
        Scan("4006381333931", "QTY3", "501")
        Assert.Equal({"4006381333931 x 3", "501 x 1"}, Grid())

        form.btnSendOrder.PerformClick()

        Assert.Equal({"4006381333931 x 3", "501 x 1"}, NewOrderItems(ordersBefore))
        Dim orderCode As String = BarCodeService.BarCodeServiceStandIn.Orders.Last().Key
        Dim address As String = OpenedAddress(browserLog)
        Assert.StartsWith("http://localhost:8089/FinishedOrder.aspx?order=", address)
        ' The service escaped the encrypted code into the query, so it is unescaped before Rijn
        ' reads ordercode back out of it.
        Assert.Equal(CInt(orderCode), Rijn.VariableFromEncryptedString(Uri.UnescapeDataString(address.Substring(address.IndexOf("=") + 1)), "ordercode"))
        Assert.False(form.Visible)
    End Sub

    <Fact>
    Public Sub ARepeatScanIncrementsAndQty0SetsOne()
        ' The second 501 adds to its existing row; QTY0 then sets the last code, 501, to one, and
        ' QTYx changes nothing.
        Scan("501", "502", "501")
        Assert.Equal({"501 x 2", "502 x 1"}, Grid())

        Scan("QTY0")
        Assert.Equal({"501 x 1", "502 x 1"}, Grid())

        Scan("QTYx", "503")
        Assert.Equal({"501 x 1", "502 x 1", "503 x 1"}, Grid())
    End Sub

    <Fact>
    Public Sub ARefusedItemIsReportedAndTheOtherItemsAreStillSent()
        Dim ordersBefore As Integer = BarCodeService.BarCodeServiceStandIn.Orders.Count
        Scan("501", "QTY-2", "502")
        Dim captions As New List(Of String)
        ' PerformClick blocks inside a modal error box; this timer still ticks in that modal loop,
        ' recording the caption of each modal form and closing it.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToArray()
                                        captions.Add(dialog.Text)
                                        dialog.Close()
                                    Next
                                End Sub
        closer.Start()

        form.btnSendOrder.PerformClick()
        closer.Stop()

        Assert.Equal({"Add To Order Error"}, captions)
        ' The service refuses quantities below 1, so 501 at -2 is left out while 502 is still
        ' added.
        Assert.Equal({"502 x 1"}, NewOrderItems(ordersBefore))
    End Sub

    <Fact>
    Public Sub AnAsyncOperationRaisesItsCompletedEventWithTheAnswer()
        Dim client As New objNorrimexService.BarCodeService
        Dim orderCode As String = Nothing
        AddHandler client.NewOrderCodeCompleted, Sub(sender, e)
                                                     orderCode = e.Result
                                                 End Sub

        ' The service stores the OrderKey with each new order, so key-7 identifies the order that
        ' this call created.
        client.NewOrderCodeAsync("key-7")

        ' The event comes through the form thread's messages, as it does in the program
        PumpUntil(Function() orderCode IsNot Nothing)
        Assert.Equal("key-7", BarCodeService.BarCodeServiceStandIn.Orders(orderCode).Key)
    End Sub
End Class
