' Lists signature certificates from fcnMyStore2Datatable in a grid so the user can pick one. The
' grid is filled when the form loads. The Select button or a double-click on the grid stores the
' chosen row's serial number and issued-to name, joined by a space, in gIKEY_SERIAL and closes the
' form. The Close button closes without setting it.
Option Explicit On
Imports Common.CommonUsing
Public Class FrmChoose_KEY

    Public Sub subViewSerial()
        Try
            Dim dtCERTS As DataTable = fcnMyStore2Datatable()
            If dtCERTS Is Nothing Then Exit Sub

            ' Keeps only signature-usage rows, sorted by IssuedTo; subSelectRow reads the serial
            ' from cell 0 and the name from cell 1, so this cell order matters.
            Dim drows() As DataRow = dtCERTS.Select("KeyUsageName='KeyNumber.Signature'", "IssuedTo")
            Dim dgRow As DataGridViewRow
            Dim dgCell As DataGridViewTextBoxCell

            For i As Integer = 0 To drows.Length - 1
                dgRow = New DataGridViewRow

                dgCell = New DataGridViewTextBoxCell
                dgCell.Value = drows(i)("SerialNumber")
                dgRow.Cells.Add(dgCell)

                dgCell = New DataGridViewTextBoxCell
                dgCell.Value = drows(i)("IssuedTo")
                dgRow.Cells.Add(dgCell)

                ' Uses the count before adding, so rows 0 and 2 are white and rows 1 and 3 lemon
                ' chiffon.
                If dgvSerial.RowCount Mod 2 <> 0 Then
                    dgRow.DefaultCellStyle.BackColor = Color.LemonChiffon
                Else
                    dgRow.DefaultCellStyle.BackColor = Color.White
                End If

                dgvSerial.Rows.Add(dgRow)
            Next
        Catch ex As Exception
            ' Errors are only logged, and any rows already added stay in the grid.
            subWriteLog("frmChoose_IKEY.subViewSerial", ex.Message)
        End Try
    End Sub

    Public Sub subSelectRow()
        If dgvSerial.RowCount > 0 Then
            Dim oRow As DataGridViewRow = dgvSerial.SelectedRows(0)
            gIKEY_SERIAL = oRow.Cells(0).Value + " " + oRow.Cells(1).Value
            Me.Close()
        End If
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        subSelectRow()
    End Sub
    Private Sub FrmChoose_KEY_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        subViewSerial()
    End Sub

    Private Sub dgvSerial_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvSerial.DoubleClick
        subSelectRow()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
