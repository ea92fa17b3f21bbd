Imports System
Imports System.Management

Public Class frmPortScan
    Public Function GetSerialPort() As Integer
        Dim results As String = ""
        Dim fAcuCare As Boolean
        Dim nPosition As Integer
        Try
            Dim search As New ManagementObjectSearcher("Select * from Win32_PnPEntity ")
            Dim info As ManagementObjectCollection = search.Get()

            fAcuCare = False
            For Each obj As ManagementObject In info
                If Convert.ToString(obj("Name")).StartsWith("Prolific USB-to-Serial") Then
                    'Record this to look in the results as well.
                    results = CStr(obj.Item("Name")).Trim
                    nPosition = results.IndexOf("(COM")
                    If nPosition >= 0 Then
                        results = results.Substring(nPosition + 4)
                        nPosition = results.IndexOf(")")
                        If nPosition >= 0 Then
                            results = results.Substring(0, nPosition)
                            fAcuCare = True
                        End If
                    End If
                End If
            Next

            If fAcuCare Then
                Return CInt(results)
            Else
                Return -1
            End If

        Catch e As Exception
            Return -1
        End Try

    End Function
End Class
