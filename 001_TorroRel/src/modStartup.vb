' Runs a tray application that drives a serial barcode scanner from a two-second timer, where each
' NextTick call performs one step of a state machine. The steps are: submit stored barcodes, find
' the COM port, open the scanner, clear the scanner's stored data, or poll it and read packets
' into the barcodes list. Main must run first: it enforces a single instance, loads and checks
' config.json, reads the PC UUID, builds the tray menu and starts the timer. A submission opens
' attachRedirect plus the query string from EncodeDataFrame. It then empties the list and sets
' clearBarcodes, so the next connected tick wipes the scanner. All state is shared through module
' fields.
Imports System.Management
Imports System.Diagnostics
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Reflection
Imports System.Collections.Generic

Module modStartup
    Public WithEvents trayIcon As New NotifyIcon
    Public WithEvents objMenu As New ContextMenu
    Public WithEvents objMenu1 As New MenuItem
    Public WithEvents objMenu2 As New MenuItem
    Public WithEvents objMenu3 As New MenuItem
    Public WithEvents CTSStateTimer As New Timer
    ''' <summary>
    ''' tick counts every timer tick, and delayTicks is the number of upcoming ticks to skip.
    ''' pollingErrorTicks counts consecutive failed polls, and lastReadTick is the tick of the last
    ''' successful read.
    ''' </summary>
    Public tick As Integer = 0
    Public delayTicks As Integer = 0
    Public pollingErrorTicks As Integer = 0
    Public lastReadTick = 0

    Public pcUUID As String
    Public COMPort As Integer = 0
    Public scannerState As Integer ' -1 = No scanner, 0 = disconnected, 1 = connected
    Public scannerID As String
    Public scannerStateMessage As String
    ''' <summary>
    ''' Index in barcodes of the most recently scanned order, or -1 when there is none. QTY codes
    ''' add to this entry.
    ''' </summary>
    Public scannerLastBarcodeIndex As Integer = -1

    Public barcodes As New List(Of OrderData)
    Public attemptToSubmitBarcodes As Boolean = False
    ''' <summary>
    ''' Set after a submission, so the next tick on a connected scanner clears the scanner's stored
    ''' data instead of reading the same barcodes again.
    ''' </summary>
    Public clearBarcodes As Boolean = False

    'Our parent protected class instance
    Public objMain As New frmMain()
    Public configSettings As Config
    Public httpStream As Stream

    Public JSONSettings As New JsonSerializerSettings

    Public objService As New objNorrimexService.BarCodeService
    Public sUserKey As String
    Public Rijn As New RijndaelString
    Public sBarCodes() As String

    ''' <summary>
    ''' GetCommandLineArgs(0) is the executable, so UBound = 1 means exactly one argument. Only
    ''' "TS", in any letter case, selects TS mode.
    ''' </summary>
    Private Function ProcessRunningMode()
        If UBound(Environment.GetCommandLineArgs) = 1 AndAlso Environment.GetCommandLineArgs(1).ToString().ToUpper() = "TS" Then
            Return "TS"
        End If
        Return "Standalone"
    End Function

    'Only 1 application on the PC can run
    Private Function IsProcessAlreadyRunning()
        ' Only processes with the same name in this session count, so each user session can run
        ' its own copy.
        Dim objCurrentProcess As Process

        'Retrieve the current process
        objCurrentProcess = Process.GetCurrentProcess()

        'Loop through all instances
        For Each proc As Process In Process.GetProcessesByName(objCurrentProcess.ProcessName)

            'If there is more than one instance and are both in the same session
            If proc.Id <> objCurrentProcess.Id AndAlso proc.SessionId = objCurrentProcess.SessionId Then
                Return True
            End If
        Next

        Return False
    End Function
    Private Function LoadConfig()
        ' The path is relative to the current working directory, not necessarily the executable's
        ' folder.
        Return JsonConvert.DeserializeObject(Of Config)(File.ReadAllText("./config.json"))
    End Function

    Private Function ValidateConfig()
        If configSettings Is Nothing Then
            ErrorMessage("Invalid or missing config.js (isNothing). Reinstall application to correct")
            Return False
        End If
        ' Each endpoint must be present and at least 13 characters long. attachRedirect is later
        ' prefixed directly to a "?uuid=..." query string.
        If configSettings.uploadEndpoint Is Nothing OrElse configSettings.uploadEndpoint.Length < 13 Then
            ErrorMessage("Invalid or missing config.js (uploadEndpoint). Reinstall application to correct")
            Return False
        End If
        If configSettings.attachRedirect Is Nothing OrElse configSettings.attachRedirect.Length < 13 Then
            ErrorMessage("Invalid or missing config.js (attachRedirect). Reinstall application to correct")
            Return False
        End If

        Return True
    End Function
    Private Sub ErrorMessage(message As String)
        MessageBox.Show(message, "Elvirio Scan", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub
    Public Sub WriteToEventLog(ByVal Entry As String, Optional ByVal EventType As EventLogEntryType = EventLogEntryType.Information)


    End Sub

    ''' <summary>
    ''' Stores the UUID of the first Win32_ComputerSystemProduct row in pcUUID and returns 0. It
    ''' returns -1 when there are no rows and -2 on any exception, leaving pcUUID Nothing, which
    ''' then joins into the submitted uuid as empty text.
    ''' </summary>
    Public Function GetPCUUID() As Integer
        Try
            Dim searcher As New ManagementObjectSearcher("SELECT * FROM Win32_ComputerSystemProduct")
            Dim collection As ManagementObjectCollection = searcher.Get()

            For Each obj As ManagementObject In collection
                pcUUID = obj("UUID").ToString()
                Return 0
            Next

            Return -1

        Catch ex As Exception
            Return -2

        End Try

    End Function
    Public Function GetSerialCOMPort() As Integer
        Try
            Dim i As Integer
            ' For a device named "USB Serial Device (COM7)", the text after "(COM" is "7)" and the
            ' text before ")" is "7", so 7 is returned. The first matching device wins. It returns
            ' -1 when none match and -2 on any exception, including CInt failing on non-numeric
            ' text.
            Dim searcher As New ManagementObjectSearcher("SELECT * FROM Win32_PnPEntity WHERE Name LIKE '%USB%' AND Name LIKE '%Serial%' AND Name LIKE '%(COM%'")
            Dim collection As ManagementObjectCollection = searcher.Get()

            For Each obj As ManagementObject In collection
                Dim name As String = obj("Name").ToString()
                i = name.IndexOf("(COM")
                If i < 0 Then
                    Continue For
                End If
                name = name.Substring(i + 4)
                i = name.IndexOf(")")
                If i < 0 Then
                    Continue For
                End If

                Return CInt(name.Substring(0, i))
            Next

            Return -1

        Catch ex As Exception
            Return -2

        End Try

    End Function

    ''' <summary>
    ''' The module is marked disconnected only when csp2Restore returns 0. The raw code is returned
    ''' so callers can log it.
    ''' </summary>
    Public Function CloseScanner() As Integer
        Dim e = csp2Restore()
        If e = 0 Then
            scannerState = 0
        End If
        Return e
    End Function
    ''' <summary>
    ''' Returns -1 for a port outside 1 to 16, and -2 unless scannerState is 0 (it defaults to 0, so
    ''' the first open passes). It returns -3 when csp2Init fails, after trying CloseScanner. COM7
    ''' is passed to csp2Init as 6.
    ''' </summary>
    Public Function OpenScanner(ByVal port As Integer) As Integer
        Dim e As Long

        If port < 1 Or port > 16 Then
            Return -1
        End If
        If scannerState <> 0 Then
            Return -2
        End If

        e = csp2Init(port - 1) ' zero based variant
        If e <> 0 Then
            CloseScanner()
            Return -3
        End If

        scannerState = 1

        Return 0
    End Function

    Public Function CheckScannerDataAvailable() As Integer
        Return csp2DataAvailable()
    End Function

    ''' <summary>
    ''' Returns -1 when the optional re-read gives no data and -2 when no ID bytes come back. Hex
    ''' does not zero-pad, so bytes 0A and 05 become "0xA5".
    ''' </summary>
    Public Function ReadScannerID(ByVal readData As Boolean) As Integer
        Dim e As Long
        Dim i As Integer
        Dim id(11) As Byte

        If readData Then
            e = csp2ReadData() ' input queue flush + new iquery
            If e < 1 Then
                Return -1
            End If
        End If

        e = csp2GetDeviceId(id, 10)
        If e < 1 Then
            Return -2
        End If

        scannerID = "0x"
        For i = 0 To e - 1
            scannerID &= Hex(id(i))
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Keeps the latest message in scannerStateMessage and echoes it to the console, tagged with
    ''' the current tick.
    ''' </summary>
    Private Sub StateMessage(ByVal message As String)
        scannerStateMessage = message
        Console.WriteLine("[LOG][" & tick & "] " & message)

    End Sub

    Public Sub BarcodeListReset()
        ' Resetting the index as well keeps a later QTY code from pointing at a removed entry.
        barcodes.Clear()
        scannerLastBarcodeIndex = -1
    End Sub

    ''' <summary>
    ''' "QTY" codes apply to the most recently scanned order. With A, QTY5, QTY3, order A gets
    ''' quantity 8, and QTY0 resets it to 0. A QTY code before any order, or with a non-numeric
    ''' suffix, is ignored.
    ''' </summary>
    Public Sub BarcodeListAdd(ByVal barcode As String)
        Dim newIndex As Integer
        Dim scannedOrder As OrderData
        Dim quantity As Decimal

        If (barcode.StartsWith("QTY")) Then
            If scannerLastBarcodeIndex = -1 Then
                Return
            End If
            ' "QTY" alone leaves an empty suffix, which fails to parse and is ignored. "QTY-2"
            ' parses and subtracts 2.
            If Not Decimal.TryParse(barcode.Substring(3), quantity) Then Return
            If quantity = 0 Then
                barcodes(scannerLastBarcodeIndex).quantity = 0
            Else
                barcodes(scannerLastBarcodeIndex).quantity += quantity
            End If
        Else

            'Search for barcode in our list
            newIndex = barcodes.FindIndex(Function(item) item.id = barcode)
            If newIndex = -1 Then
                scannedOrder = New OrderData()
                scannedOrder.id = barcode
                scannedOrder.quantity = 0
                scannedOrder.scanCount = 1
                barcodes.Add(scannedOrder)
                scannerLastBarcodeIndex = barcodes.Count - 1

            Else
                barcodes(newIndex).scanCount += 1
                scannerLastBarcodeIndex = newIndex

            End If

        End If


    End Sub
    ''' <summary>
    ''' Builds a flat array of alternating id and value. The value is the quantity when one was set,
    ''' else the scan count, so order 1234 scanned twice gives [1234,2]. An id that is not a whole
    ''' number, such as the empty one of a failed packet, is left out.
    ''' </summary>
    Public Function EncodeDataFrame() As String

        Dim i As Integer
        Dim j As Integer
        Dim arr As JArray = New JArray

        For i = 0 To barcodes.Count - 1
            ' The id is re-emitted as a number, so "00123" is sent as 123. Ids beyond the Int32
            ' range are dropped.
            If Not Integer.TryParse(barcodes(i).id, j) Then Continue For
            arr.Add(j)
            ' A quantity reset by QTY0 falls back to sending the scan count.
            If barcodes(i).quantity <> 0 Then
                arr.Add(barcodes(i).quantity)
            Else
                arr.Add(barcodes(i).scanCount)
            End If

        Next

        JSONSettings.NullValueHandling = NullValueHandling.Ignore

        ' With scannerID "0xA5", pcUUID "X" and tick 40, this gives "?uuid=0xA5-X&tick=40&list="
        ' followed by the compact JSON array.
        Return "?uuid=" & scannerID & "-" & pcUUID & "&tick=" & tick & "&list=" & JsonConvert.SerializeObject(arr, Formatting.None, JSONSettings)

    End Function

    ''' <summary>
    ''' POSTs the UTF-8 JSON body and returns the response text. On a WebException whose response
    ''' has a ContentLength other than 0, it returns the error body, and otherwise "Unknown error".
    ''' Exceptions while writing the request, or of other types, propagate to the caller.
    ''' </summary>
    Private Function SendToAPI(ByVal path As String, ByVal json As String) As String
        'Set page endpoint
        Dim httpRequest As WebRequest = WebRequest.Create(path)
        Dim textEncoding As UTF8Encoding = Encoding.UTF8
        'Create a POST request
        httpRequest.Method = "POST"
        'Body is configured as JSON to match our variables
        httpRequest.ContentType = "application/json"

        'Convert POST data to a byte array
        Dim postBytes() As Byte = textEncoding.GetBytes(json)
        'Set content length
        httpRequest.ContentLength = postBytes.Length
        'Begin POST
        httpStream = httpRequest.GetRequestStream()
        httpStream.Write(postBytes, 0, postBytes.Length)
        httpStream.Close()

        Try
            Using response As WebResponse = httpRequest.GetResponse()
                Using stream As Stream = response.GetResponseStream()
                    Using reader = New StreamReader(stream)
                        Return reader.ReadToEnd()
                    End Using
                End Using
            End Using

        Catch ex As WebException
            If ex.Response IsNot Nothing Then
                If ex.Response.ContentLength <> 0 Then
                    Using stream = ex.Response.GetResponseStream()
                        Using reader = New StreamReader(stream)
                            Return reader.ReadToEnd()
                        End Using
                    End Using
                End If
            End If
        End Try

        'Return error message
        Return "Unknown error"

    End Function

    ''' <summary>
    ''' No HTTP request is made here: the URL goes to Process.Start, so the system's default handler
    ''' opens it. The timer is stopped during the hand-off. NextTick is then called at once, and
    ''' since the list is now empty it cannot recurse into another submission.
    ''' </summary>
    Public Sub SubmitBarcodesToAPI()
        CTSStateTimer.Stop()
        Process.Start(configSettings.attachRedirect & EncodeDataFrame())
        attemptToSubmitBarcodes = False
        BarcodeListReset()
        clearBarcodes = True
        CTSStateTimer.Start()
        NextTick()

    End Sub

    Private Sub CTSStateTimer_Tick(sender As Object, e As EventArgs) Handles CTSStateTimer.Tick
        NextTick()
    End Sub

    ''' <summary>
    ''' Checks run in priority order and each branch returns, so a tick performs one action. The
    ''' timer is stopped while a step runs, so no tick fires during slow WMI or scanner calls or
    ''' while the modal MessageBox pumps messages.
    ''' </summary>
    Private Sub NextTick()
        tick += 1
        ' tick still advances while ticks are skipped. With the 2000 ms interval, delayTicks = 2
        ' postpones the next step by about four seconds.
        If delayTicks > 0 Then
            delayTicks -= 1
            Return
        End If

        ' Processing state
        CTSStateTimer.Stop()

        ' Got barcodes stored in list
        If barcodes.Count > 0 Then
            StateMessage("Scanner got " & barcodes.Count & " barcodes")
            SubmitBarcodesToAPI()
            CTSStateTimer.Start()
            Return
        End If

        ' No COM port resolved
        If COMPort < 1 Then
            StateMessage("Searching for scanner COM Port..")

            ' A found port is only stored here, and opening waits for the next tick. Failures (-1
            ' or -2) leave COMPort below 1, so discovery repeats after the delay.
            COMPort = GetSerialCOMPort()

            CTSStateTimer.Start()
            If COMPort < 1 Then
                StateMessage("Error: couldnt resolve COM port. Please check scanner connection")
                delayTicks = 2
                Return
            End If
            If COMPort > 16 Then
                StateMessage("Error: found COM port exceeded range (1-16)")
                COMPort = -1
                delayTicks = 2
                Return
            End If

            Return
        End If

        StateMessage("Found COM " & COMPort & ". Attempting to open..")

        ' Scanner state disconnected
        Dim r As Long
        ' On success this returns, and the following tick moves on to clearing or polling.
        If scannerState = 0 Then
            r = OpenScanner(COMPort)
            objMain.Show()
            If r <> 0 Then
                StateMessage("Error: could not connect to scanner [COM" & COMPort & "][" & r & "][" & tick & "]")
                CTSStateTimer.Start()
                Return
            End If

            CTSStateTimer.Start()
            Return
        End If

        ' Clear all scanner barcodes
        If clearBarcodes Then
            StateMessage("Purging barcodes from scanner..")

            csp2ClearData()
            clearBarcodes = False

            CTSStateTimer.Start()
            Return
        End If

        ' Check for scanned barcodes
        StateMessage("Checking scanner for new barcodes..")

        r = csp2DataAvailable()

        If r < 1 Then
            ' Scanner not found
            StateMessage("No scanner or data unavailable")
            delayTicks = 1
            ' After more than 60 ticks without a read (about two minutes at two seconds per tick),
            ' a modal box pauses polling until OK is pressed. lastReadTick is then reset, so the
            ' box returns only after another 60 ticks.
            If tick - lastReadTick > 60 Then
                MessageBox.Show("Disabling scanner read to preserve scanner battery" & vbCrLf & "Press OK to resume scanner reads", "Elvirio Scan " & tick & " - " & lastReadTick & " - " & tick - lastReadTick & " - " & r, MessageBoxButtons.OK, MessageBoxIcon.Information)
                lastReadTick = tick
            End If
            pollingErrorTicks += 1
            ' After 10 consecutive failed polls, COMPort 0 forces port discovery again. Reopening
            ' follows only if CloseScanner returned 0 and set scannerState to 0, and otherwise
            ' polling resumes on the old connection.
            If pollingErrorTicks = 10 Then
                r = CloseScanner()
                StateMessage("Resetting DLL [" & r & "]..")
                pollingErrorTicks = 0
                COMPort = 0
                CTSStateTimer.Start()
                Return
            End If

            ' Retry after few seconds delay
            CTSStateTimer.Start()
            Return
        End If

        ' Data available huzzah, lets grab it
        pollingErrorTicks = 0

        StateMessage("Reading scanned barcodes..")

        ' A positive result is taken as the packet count to fetch below.
        r = csp2ReadData()

        If (r < 1) Then
            StateMessage("No barcodes available or faulty cable [" & r & "]..")
            delayTicks = 2
            CTSStateTimer.Start()
            Return
        End If

        ' Parse results of barcode scans
        Dim buf(0 To 100) As Byte
        Dim packetIndex As Long
        Dim packetLength As Long
        Dim barcode As String
        Dim i As Long
        For packetIndex = 0 To r - 1
            barcode = ""
            ' Bytes 2 to packetLength-5 are kept, so a 12-byte packet yields the 6 characters at
            ' indexes 2 to 7. A failed or short packet gives an empty barcode, which is still
            ' added.
            packetLength = csp2GetPacket(buf, packetIndex, 100)
            If packetLength > 0 Then
                For i = 2 To packetLength - 5
                    barcode &= Chr(buf(i))
                Next
            End If

            ' Add the barcode to the list
            BarcodeListAdd(barcode)
        Next

        ' Refreshes scannerID for the next submission without re-reading data. The stored barcodes
        ' are submitted by the first branch on the next tick.
        ReadScannerID(False)
        lastReadTick = tick

        StateMessage("Scanner connected (COM" & COMPort & ")")

        CTSStateTimer.Start()

    End Sub
    ' Init GUI dialog
    Public Sub InitGUI()
        ' POST bodies are sent without first waiting for an HTTP 100-Continue reply.
        System.Net.ServicePointManager.Expect100Continue = False

        'Initilize form controls
        trayIcon.Text = "ELVIRIO Order Scan"
        ' The icon file is loaded from the current working directory.
        trayIcon.Icon = New System.Drawing.Icon("barcode.ico")
        trayIcon.Visible = True
        objMenu1.Name = "mnuScan"
        objMenu1.Text = "View Log"
        objMenu1.RadioCheck = True
        objMenu1.Checked = True
        objMenu.MenuItems.Add(objMenu1)

        objMenu2.Name = "mnuVersion"
        objMenu2.Text = "Version " & Application.ProductVersion
        objMenu.MenuItems.Add(objMenu2)


        objMenu3.Name = "mnuExit"
        objMenu3.Text = "Exit"
        objMenu.MenuItems.Add(objMenu3)

        'Assign the context menu to our tray icon
        trayIcon.ContextMenu = objMenu
    End Sub
    ' Starts event loop
    Public Sub StartEventLoop()
        ' Each timer tick runs one NextTick step, every 2000 ms.
        CTSStateTimer.Interval = 2000
        CTSStateTimer.Start()

    End Sub

    ''' <summary>
    ''' The order matters: pcUUID and the config must be set before the timer can submit anything.
    ''' Application.Run without a form keeps the message loop alive until MenuItem3_Click calls
    ''' ExitThread.
    ''' </summary>
    Public Sub Main()
        'Only 1 system user can use this application
        If IsProcessAlreadyRunning() = True Then
            ErrorMessage("ELVIRIO Scan application already running on this machine. Exiting application.")
            Return
        End If

        'Load settings from config.json
        configSettings = LoadConfig()
        If Not ValidateConfig() Then
            Return
        End If

        GetPCUUID()

        InitGUI()

        StartEventLoop()

        'Shows the main form
        objMain.Show()

        'Starts the application
        Application.Run()

    End Sub
    'Sub items (menu item clicks for context menu)
    Private Sub TrayItem_Click(sender As System.Object, e As System.EventArgs) Handles trayIcon.Click
        'Show the main form
        objMain.Show()
    End Sub
    Private Sub MenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles objMenu1.Click
        'Show the main form
        objMain.Show()
    End Sub
    Private Sub MenuItem2_Click(sender As System.Object, e As System.EventArgs) Handles objMenu2.Click
        'Show our app version
        Try
            frmVersion.Show()

        Catch ex As Exception


        End Try

    End Sub
    ''' <summary>
    ''' The timer is stopped before the scanner is closed, so no tick can poll a closed port. The
    ''' tray icon is disposed so it leaves the tray before the message loop ends.
    ''' </summary>
    Private Sub MenuItem3_Click(sender As System.Object, e As System.EventArgs) Handles objMenu3.Click
        'Close the application tread
        CTSStateTimer.Stop()
        CloseScanner()
        trayIcon.Dispose()
        Application.ExitThread()

    End Sub
End Module
