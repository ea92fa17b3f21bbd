''' <summary>
''' The scanner maker's CSP2 library (csp2.dll) that reads the barcodes stored in the scanner.
''' </summary>
Module modCsp2
    Public Declare Function csp2Init Lib "csp2.dll" (ByVal nComPort As Integer) As Integer
    Public Declare Function csp2Restore Lib "csp2.dll" () As Integer
    Public Declare Function csp2DataAvailable Lib "csp2.dll" () As Integer
    Public Declare Function csp2ReadData Lib "csp2.dll" () As Integer
    Public Declare Function csp2GetPacket Lib "csp2.dll" (ByVal szBarData() As Byte, ByVal nBarcodeNumber As Integer, ByVal nMaxLength As Integer) As Integer
    Public Declare Function csp2GetDeviceId Lib "csp2.dll" (ByVal szDeviceId() As Byte, ByVal nMaxLength As Integer) As Integer
    Public Declare Function csp2ClearData Lib "csp2.dll" () As Integer
End Module
