''' <summary>
''' Drives modStartup's shared barcode list, its configuration loading, the log window and the
''' version menu directly. BarcodeListAdd ignores a QTY code that has no barcode before it, and it
''' counts a repeat scan into the code's earlier entry. QTY codes change the last code's quantity:
''' QTY5 then QTY3 take 5678 to 8, while QTY2 then QTY0 leave 90 at 1. EncodeDataFrame puts the
''' scanner ID and PC UUID, joined by a hyphen, and then the tick in front of the list.
''' BarcodeListReset brackets each list test because the list is module state, and the log window
''' appends each changed state message and only hides when closed.
''' </summary>
Public Class StartupTests
    <Fact>
    Public Sub QtyCodesAndRepeatScansShapeTheEncodedList()
        BarcodeListReset()
        scannerID = "0x1A2B"
        pcUUID = "PC-1"
        For Each code In {"QTY4", "1234", "1234", "5678", "QTY5", "QTY3", "90", "QTY2", "QTY0"}
            BarcodeListAdd(code)
        Next

        Dim frame As String = EncodeDataFrame()

        Assert.StartsWith("?uuid=0x1A2B-PC-1&tick=" & tick & "&list=", frame)
        Assert.Equal({1234D, 2D, 5678D, 8D, 90D, 1D}, EncodedList(frame))
        BarcodeListReset()
    End Sub

    <Fact>
    Public Sub AQtyCodeFirstInTheBatchAfterASubmitIsIgnored()
        BarcodeListAdd("1234")
        BarcodeListAdd("5678")
        BarcodeListReset()

        BarcodeListAdd("QTY2")
        BarcodeListAdd("90")

        Assert.Equal({90D, 1D}, EncodedList(EncodeDataFrame()))
        BarcodeListReset()
    End Sub

    <Fact>
    Public Sub TheShippedConfigLoadsAndValidates()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory

        configSettings = CallStartup("LoadConfig")

        Assert.True(CallStartup("ValidateConfig"))
        Assert.StartsWith("http://localhost:", configSettings.attachRedirect)
    End Sub

    <Fact>
    Public Sub TheLogWindowShowsTheLatestStateMessageAndSurvivesClosing()
        objMain.Show()
        scannerStateMessage = "Searching for scanner COM Port.."
        PumpUntil(Function() objMain.txtLog.Text.Contains(scannerStateMessage))
        scannerStateMessage = "Scanner connected (COM3)"
        PumpUntil(Function() objMain.txtLog.Text.Contains(scannerStateMessage))
        Assert.EndsWith("Searching for scanner COM Port.." & vbCrLf & "Scanner connected (COM3)" & vbCrLf, objMain.txtLog.Text)

        objMain.Close()
        Assert.False(objMain.IsDisposed)
        Assert.False(objMain.Visible)

        objMain.Show()
        Assert.True(objMain.Visible)
        objMain.Hide()
    End Sub

    <Fact>
    Public Sub TheVersionMenuShowsTheVersion()
        objMenu2.PerformClick()

        Dim shown As frmVersion = Application.OpenForms.OfType(Of frmVersion)().Single()
        Dim version = GetType(frmVersion).Assembly.GetCustomAttributes(GetType(Reflection.AssemblyInformationalVersionAttribute), False)
        Assert.Equal("Version " & version.Cast(Of Reflection.AssemblyInformationalVersionAttribute)().Single().InformationalVersion, shown.lblVersion.Text)
        shown.Close()
    End Sub
End Class
