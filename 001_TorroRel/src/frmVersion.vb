''' <summary>
''' Shows the running application's product version in its label on load.
''' </summary>
Public Class frmVersion
    Private Sub frmVersion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.lblVersion.Text = "Version " & Application.ProductVersion
    End Sub
End Class
