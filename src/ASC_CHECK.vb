''' <summary>
''' Shows the check table that Form2's Check fills into dt before ShowDialog.
''' </summary>
Public Class ASC_CHECK

    Public dt As New DataTable

    Private Sub ASC_CHECK_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DataGridView1.DataSource = dt
    End Sub

End Class
