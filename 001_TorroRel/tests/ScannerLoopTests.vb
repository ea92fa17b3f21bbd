Imports System.IO

' The scanner loop through the program's own NextTick, with the stand-ins of stubs/ for WMI, the
' CSP2 library and the browser: their devices are the files of a folder of this test's own.
Public Class ScannerLoopTests
    Implements IDisposable

    ''' <summary>
    ''' One fresh folder per test holds both the WMI class files and the port files, and Dispose
    ''' deletes it with everything in it.
    ''' </summary>
    ReadOnly devices As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        Directory.CreateDirectory(devices)
        Environment.SetEnvironmentVariable("WMI_STUB_DIR", devices)
        Environment.SetEnvironmentVariable("CSP2_STUB_DIR", devices)
        Environment.SetEnvironmentVariable("BROWSER_STUB_LOG", Path.Combine(devices, "browser.log"))
        configSettings = New Config With {.attachRedirect = BehindBrowser("http://localhost:8089/attach")}
        ' The loop's state lives in module fields that outlive each test, so all of it is reset
        ' here; the fixed pcUUID keeps the attach address predictable.
        CloseScanner()
        BarcodeListReset()
        COMPort = 0
        tick = 0
        lastReadTick = 0
        delayTicks = 0
        pollingErrorTicks = 0
        clearBarcodes = False
        pcUUID = "PC-UUID"
        ' Only the USB Serial Port entry names a port that the search accepts, so COM3 is found by
        ' default.
        WriteDevices("Win32_PnPEntity", "Name=USB Input Device", "Name=USB Serial Port (COM3)")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CTSStateTimer.Stop()
        CloseScanner()
        objMain.Hide()
        Directory.Delete(devices, True)
    End Sub

    Private Sub WriteDevices(ByVal fileName As String, ParamArray lines As String())
        ' A WMI class file lists one instance per line as tab-separated Property=Value pairs; a
        ' port file holds the device ID followed by the stored barcodes.
        File.WriteAllLines(Path.Combine(devices, fileName & ".txt"), lines)
    End Sub

    Private Sub NextTicks(ByVal count As Integer)
        For i As Integer = 1 To count
            ' NextTick is private to modStartup, and each call runs one step of the scanner loop.
            CallStartup("NextTick")
        Next
    End Sub

    <Fact>
    Public Sub TheLoopReadsTheScannerOpensTheAttachPageAndPurgesTheScanner()
        WriteDevices("COM3", "1A2B3C4D", "1234", "5678", "QTY5", "1234")

        NextTicks(4) ' find the port, open it, read the barcodes, submit them and purge

        Assert.Equal("0x1A2B3C4D", scannerID)
        ' Purging leaves only the device ID line in the port file.
        Assert.Equal({"1A2B3C4D"}, File.ReadAllLines(Path.Combine(devices, "COM3.txt")))
        Assert.Equal("Purging barcodes from scanner..", scannerStateMessage)
        Dim address As String = OpenedAddress(Path.Combine(devices, "browser.log"))
        Assert.StartsWith("http://localhost:8089/attach?uuid=0x1A2B3C4D-PC-UUID&tick=4&list=", address)
        ' The list alternates code and quantity: 1234 counts 2 even though 5678 came between its
        ' two scans, and QTY5 sets 5678 to 5.
        Assert.Equal({1234D, 2D, 5678D, 5D}, EncodedList(address))
        Assert.Empty(barcodes)
    End Sub

    <Fact>
    Public Sub CodesThatAreNotNumbersAreLeftOutOfTheList()
        WriteDevices("COM3", "1A2B3C4D", "1234", "QTYx", "AB12")

        NextTicks(4)

        ' QTYx changes nothing, and AB12 is dropped because it is not a number.
        Assert.Equal({1234D, 1D}, EncodedList(OpenedAddress(Path.Combine(devices, "browser.log"))))
    End Sub

    <Fact>
    Public Sub WithoutAMatchingPortTheSearchIsRetriedAfterTheDelay()
        WriteDevices("Win32_PnPEntity", "Name=USB Input Device", "Name=Communications Port (COM1)")

        NextTicks(1)
        Assert.Equal(-1, COMPort)
        Assert.Equal("Error: couldnt resolve COM port. Please check scanner connection", scannerStateMessage)

        WriteDevices("Win32_PnPEntity", "Name=USB Serial Port (COM3)")
        ' The failed search set delayTicks to 2, so these two ticks only count down, and the next
        ' tick searches again.
        NextTicks(2)
        Assert.Equal(-1, COMPort)
        NextTicks(1)
        Assert.Equal(3, COMPort)
    End Sub

    <Fact>
    Public Sub APortAbove16IsRefused()
        ' 17 lies outside 1 to 16, so it is handled like finding no port, with the same two-tick
        ' delay.
        WriteDevices("Win32_PnPEntity", "Name=USB Serial Port (COM17)")

        NextTicks(1)

        Assert.Equal(-1, COMPort)
        Assert.Equal(2, delayTicks)
        Assert.Equal("Error: found COM port exceeded range (1-16)", scannerStateMessage)
    End Sub

    <Fact>
    Public Sub TenFailedChecksCloseTheScannerAndSearchAgain()
        ' With only the device ID in the port file, the scanner opens on the second tick and the
        ' checks that follow fail.
        WriteDevices("COM3", "1A2B3C4D")
        NextTicks(2)
        Assert.Equal(1, scannerState)

        NextTicks(18) ' nine failed checks, each followed by a delay tick
        Assert.Equal(3, COMPort)
        ' The tenth failed check closes the scanner and zeroes COMPort, so the next tick starts a
        ' new search.
        NextTicks(1)

        Assert.Equal(0, COMPort)
        Assert.Equal(0, scannerState)
        Assert.Equal("Resetting DLL [0]..", scannerStateMessage)
    End Sub

    <Fact>
    Public Sub ExitStopsTheLoopAndClosesTheScanner()
        WriteDevices("COM3", "1A2B3C4D")
        NextTicks(2)
        Assert.Equal(1, scannerState)

        ' Exit's ExitThread disposes the clicking thread's forms: a thread of its own keeps the shared ones.
        Dim click As New Threading.Thread(Sub() objMenu3.PerformClick())
        click.Start()
        click.Join()

        Assert.False(CTSStateTimer.Enabled)
        Assert.Equal(0, scannerState)
    End Sub

    <Fact>
    Public Sub GetPCUUIDReadsTheUUID()
        WriteDevices("Win32_ComputerSystemProduct", "UUID=4C4C4544-0042-3510-8052-B4C04F4A4D32" & vbTab & "Name=PC")

        ' A return of 0 means success; the UUID property is taken, and the Name beside it is
        ' ignored.
        Assert.Equal(0, GetPCUUID())
        Assert.Equal("4C4C4544-0042-3510-8052-B4C04F4A4D32", pcUUID)
    End Sub

    <Fact>
    Public Sub PortScanFindsTheProlificPort()
        ' The instance without a Name reads as Nothing, and GetSerialPort still picks the Prolific
        ' entry's COM5 over COM3.
        WriteDevices("Win32_PnPEntity", "Name=USB Serial Port (COM3)", "DeviceID=ROOT\UNNAMED", "Name=Prolific USB-to-Serial Comm Port (COM5)")

        Using scan As New frmPortScan
            Assert.Equal(5, scan.GetSerialPort())
        End Using
    End Sub
End Class
