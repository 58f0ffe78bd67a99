' Drives a hidden Excel automation instance (exl) and a SQL connection from one form. Loading
' picks a server configuration, fixes the thread culture, hides Excel and presets the month and
' year. The load button opens one workbook in that instance and shows it. The process button opens
' the connection, runs seven processing steps in a fixed order and times them. Closing the form
' quits Excel and releases its COM object.
Imports Microsoft.Office.Interop.Excel
Partial Public Class Form1
    ''' <summary>
    ''' Releases in a loop until the COM reference count reaches zero, swallows any exception (such
    ''' as a Nothing reference) and clears the caller's variable through ByRef in every case.
    ''' </summary>
    Private Sub ReleaseComObject(ByRef Reference As Object)
        Try
            Do
            Loop While System.Runtime.InteropServices.Marshal.ReleaseComObject(Reference) > 0
        Catch
        Finally
            Reference = Nothing
        End Try

    End Sub

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Quit has to run before the release, because the release sets exl to Nothing.
        exl.Quit()
        ReleaseComObject(exl)
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim FiltedServerList As ArrayList = ConfigLoader(INIPATH)

        Me.Hide()
        ' The selection dialog opens for zero or several matching servers; with exactly one, it is
        ' used directly. The form stays hidden until the dialog closes.
        If FiltedServerList.Count = 0 Or FiltedServerList.Count > 1 Then
            FormSelectserver.inipath = INIPATH
            FormSelectserver.FiltedServerList = FiltedServerList
            FormSelectserver.ShowDialog()
        End If
        Me.Show()

        ' Number and date formatting on this thread then follows en-US rather than the machine's
        ' regional settings.
        System.Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.CreateSpecificCulture("en-US")

        exl.Visible = False
        exl.WindowState = XlWindowState.xlNormal

        NudMonth.Value = Date.Now.Month
        NudYear.Value = Date.Now.Year

        SqlConnection1.ConnectionString = GetSqlConnString()

        LblServer.Text = CFDescription

    End Sub

    Private Sub BtnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLoad.Click
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            TbxExcelPath.Text = OpenFileDialog1.FileName
            If IO.File.Exists(TbxExcelPath.Text) = True Then
                exl.Workbooks.Open(IO.Path.GetFullPath(TbxExcelPath.Text))
                exl.Visible = True
                ' Disabled only after a successful open, so at most one workbook is opened through
                ' this form.
                BtnLoad.Enabled = False
            Else
                MsgBox("File not Exist.")
            End If
        End If
    End Sub

    Private Sub BtnProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnProcess.Click
        MsgBox("ขั้นตอนนี้ อาจใช้เวลานาน 1-5 นาที กรุณารอจนกว่าจะขึ้นข้อความ ""ดำเนินการเสร็จแล้ว""")
        Dim PassTime = Date.Now
        Try
            SqlConnection1.Open()

            Cursor = Cursors.WaitCursor
            exl.Cursor = XlMousePointer.xlWait

            ' The steps run in this order; an exception in one skips the rest and jumps to the
            ' Catch.
            ProcessGroupPL()
            ProcessGroupBS()
            ProcessGroupTB()
            ProcessPL2()
            ProcessCGS2()
            ProcessInventory()
            ProcessScrap()

            Cursor = Cursors.Default
            exl.Cursor = XlMousePointer.xlDefault

            ' TimeSpan parts are components, so a 65.2 s run shows "1m:5s:200ms".
            LblTime.Text = Date.Now.Subtract(PassTime).Minutes.ToString("0") & "m:" & Date.Now.Subtract(PassTime).Seconds.ToString("0") & "s:" & Date.Now.Subtract(PassTime).Milliseconds.ToString("0") & "ms"
            MsgBox("ดำเนินการเรียบร้อยแล้ว")

        Catch ex As Exception
            MsgBox(ex.Message)

            Cursor = Cursors.Default
            exl.Cursor = XlMousePointer.xlDefault
        Finally
            ' Closes the connection whether processing succeeded or failed.
            SqlConnection1.Close()
        End Try
    End Sub

End Class
