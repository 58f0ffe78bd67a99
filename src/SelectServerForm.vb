''' <summary>
''' Asks which server to connect to when the INI file lists none or several.
''' </summary>
Public Class SelectServerForm

    Public inipath As String
    Public FiltedServerList As ArrayList

    Private Sub SelectServerForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LstServer.Items.Clear()
        LstServer.Items.AddRange(FiltedServerList.ToArray)
        If FiltedServerList.Count = 0 Then
            LblMessage.Text = "No server found in " & inipath
        Else
            LstServer.SelectedIndex = 0
        End If
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        If LstServer.SelectedItem IsNot Nothing Then SelectServer(inipath, LstServer.SelectedItem)
        Me.Close()
    End Sub

End Class
