Imports Microsoft.VisualBasic
Module modSageInterface

    '---------------------------------------------------------------------------------
    ' Declares
    '---------------------------------------------------------------------------------
    Private Declare Function GetDesktopWindow Lib "user32" () As Integer
    Private Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hwnd As Integer, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer
    Private Declare Function GetWindow Lib "user32" (ByVal hwnd As Integer, ByVal wCmd As Integer) As Integer
    Private Declare Function SendMessageStr Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As IntPtr
    Private Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hwnd1 As Integer, ByVal hwnd2 As Integer, ByVal sString1 As String, ByVal sString2 As String) As Integer

    '---------------------------------------------------------------------------------
    ' Global constants
    '---------------------------------------------------------------------------------
    Private Const GW_HWNDFIRST = 0
    Private Const GW_HWNDNEXT = 2
    Private Const GW_HWNDPREV = 3
    Private Const GW_CHILD = 5
    Private Const WM_CHAR = &H102

    Public Function SendToSage() As Boolean
        Dim szClass As String
        Dim szTitle As String
        Dim NextWin As Integer
        Dim ChildWin As Integer
        Dim bFound As Boolean
        Try
            szClass = Space(255)
            szTitle = Space(255)

            'Descend into the child up one level from Desktop window
            NextWin = GetWindow(GetDesktopWindow(), GW_CHILD)

            bFound = False
            Do While NextWin 'remember, zero evaluates to False
                If GetWindowText(NextWin, szTitle, 255) > 0 Then
                    If Left(szTitle, Len("Product Record")) = "Product Record" Then
                        If GetClassName(NextWin, szClass, 255) > 0 Then
                            If Left(szClass, Len("#32770")) = "#32770" Then
                                ChildWin = GetWindow(NextWin, GW_CHILD)
                                Do Until ChildWin = 0
                                    If GetWindowText(ChildWin, szTitle, 255) > 0 Then
                                        If GetClassName(ChildWin, szClass, 255) > 0 Then
                                            If szTitle.StartsWith("Details") AndAlso LoadField(ChildWin, "Bar Code", sBarCodes(0).Trim) Then bFound = True
                                            If UBound(sBarCodes) >= 1 AndAlso szTitle.StartsWith("Web") AndAlso LoadField(ChildWin, "Bar Code 2", sBarCodes(1).Trim) Then bFound = True
                                            If UBound(sBarCodes) >= 2 AndAlso szTitle.StartsWith("Web") AndAlso LoadField(ChildWin, "Bar Code 3", sBarCodes(2).Trim) Then bFound = True
                                            If UBound(sBarCodes) >= 3 AndAlso szTitle.StartsWith("Web") AndAlso LoadField(ChildWin, "Bar Code 4", sBarCodes(3).Trim) Then bFound = True
                                        End If
                                    End If
                                    ChildWin = GetWindow(ChildWin, GW_HWNDNEXT)
                                Loop
                            End If
                        End If
                    End If
                End If
                NextWin = GetWindow(NextWin, GW_HWNDNEXT)
            Loop

            If bFound Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Function LoadField(ByVal nArgHandle As Integer, ByVal sFieldDesc As String, ByVal sBarCode As String) As Boolean
        Dim nPos As Integer
        Dim sWinText As String
        Dim sWinClass As String
        Dim NextWin As Integer
        Dim bFound As Boolean
        Dim nChar As Integer

        Try
            sWinClass = Space(255)
            sWinText = Space(255)

            NextWin = GetWindow(nArgHandle, GW_CHILD)
            bFound = False

            Do Until NextWin = 0

                If GetWindowText(NextWin, sWinText, 255) > 0 Then
                    If sWinText.Trim.StartsWith(sFieldDesc.Trim) Then
                        Select Case sFieldDesc
                            Case "Bar Code"
                                NextWin = GetWindow(NextWin, GW_HWNDPREV)
                            Case Else
                                NextWin = GetWindow(NextWin, GW_HWNDNEXT)
                        End Select
                        If GetClassName(NextWin, sWinClass, 255) > 0 Then
                            If Left(sWinClass, Len("Edit")) = "Edit" Then
                                For nChar = 0 To sBarCode.Trim.Length - 1
                                    SendMessageStr(NextWin, WM_CHAR, Asc(sBarCode.Trim.Substring(nChar, 1)), nPos)
                                Next
                                bFound = True
                                Exit Do
                            End If
                        End If
                        ' The walk goes on after the label, not from the window before it
                        If sFieldDesc = "Bar Code" Then NextWin = GetWindow(NextWin, GW_HWNDNEXT)
                    End If
                End If

                NextWin = GetWindow(NextWin, GW_HWNDNEXT)
            Loop

            If bFound Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function
End Module
