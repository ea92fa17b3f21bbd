Public Class frmBuildOrder
    Dim sString As String
    Dim nRowIndex As Integer

    Private Sub frmBuildOrder_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Me.timeOrder.Start()
            sString &= e.KeyChar
        Catch ex As Exception

        End Try
    End Sub

    Private Sub timeOrder_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timeOrder.Tick
        Dim rowcount As Integer
        Dim QuantityCount As Integer

        Try
            Me.timeOrder.Stop()
            If sString.Trim() <> "" Then

                If sString.Trim.StartsWith("QTY") Then
                    'we want to set the quantity of the last barcode scanned
                    If CInt(sString.Trim().Substring(3)) = 0 Then
                        'if the quantity is zero then the person wants to reset the value to 1
                        QuantityCount = 0
                        If nRowIndex >= 0 Then Me.dgOrder.Item(1, nRowIndex).Value = 1
                    Else
                        QuantityCount += CInt(sString.Trim().Substring(3))
                        If nRowIndex >= 0 Then Me.dgOrder.Item(1, nRowIndex).Value = QuantityCount
                    End If
                Else
                    Dim blnMatch As Boolean = False
                    ' first validate that the barcode is not already in our grid
                    For rowcount = 0 To Me.dgOrder.Rows.Count - 1
                        If sString.Trim.ToUpper = Me.dgOrder.Item(0, rowcount).Value.ToString.Trim.ToUpper Then
                            blnMatch = True
                            nRowIndex = rowcount
                        End If
                    Next
                    If Not blnMatch Then
                        ' we didn't find a match thus we want to
                        ' 1. Add a row to the datagrid and assign the barcode
                        ' 2. Set the quantity of that row to one and set our RowIndex variable to that row value
                        Me.dgOrder.Rows.Add()
                        nRowIndex = Me.dgOrder.Rows.Count - 1
                        Me.dgOrder.Item(0, nRowIndex).Value = sString.Trim
                        Me.dgOrder.Item(1, nRowIndex).Value = 1
                    Else
                        ' we did find a match thus all we want to do is increment the quantity
                        Me.dgOrder.Item(1, nRowIndex).Value += 1
                    End If

                End If
            End If

            'clear string variable as barcode scanner preappends keys each time it is activated
            sString = ""
        Catch ex As Exception
            ' a code that can't be read is dropped, so that the next scan starts afresh
            sString = ""
        End Try
    End Sub

    Private Sub frmBuildOrder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.dgOrder.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgOrder.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            sString = ""
            nRowIndex = -1
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnSendOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendOrder.Click
        Try
            Dim strURL As String
            Dim strOrderCode As String
            Dim strOrderResult As String
            Dim rowcount As Integer
            strOrderCode = objService.NewOrderCode(sUserKey)

            For rowcount = 0 To Me.dgOrder.Rows.Count - 1
                strOrderResult = objService.NewOrderItem(sUserKey, strOrderCode, Me.dgOrder.Item(0, rowcount).Value.ToString, CInt(Me.dgOrder.Item(1, rowcount).Value.ToString))
                If strOrderResult <> "Added" Then
                    System.Windows.Forms.MessageBox.Show("Unable to add item " & Me.dgOrder.Item(0, rowcount).Value.ToString & " to order. " & strOrderResult, "Add To Order Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                End If
            Next

            strURL = objService.AddressForFinishedOrder(Rijn.EncryptVariablesForQuerystring("ordercode=" & strOrderCode))
            If strURL.Trim() <> "" Then System.Diagnostics.Process.Start(strURL)

            Me.Close()
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("Unable to process scanned data.  Returned error is " & ex.Message, "Scan Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub
End Class
