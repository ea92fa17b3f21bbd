Public Class frmMain
    Dim sShownMessage As String

    Private Sub timeLog_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timeLog.Tick
        ' Append the scanner's state message each time it changes
        If scannerStateMessage IsNot Nothing AndAlso scannerStateMessage <> sShownMessage Then
            sShownMessage = scannerStateMessage
            Me.txtLog.AppendText(sShownMessage & vbCrLf)
        End If
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The one instance is shown again from the tray, so closing only hides it
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub
End Class
