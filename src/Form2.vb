' Fills a worksheet in an Excel workbook chosen by the user with general-ledger balances for one
' month and year read from SQL Server. A single hidden Excel instance is created with the form and
' shared by every handler. BtnLoad opens the workbook, and BtnProcess opens the connection and
' runs ProcessASC, which queries balances and pastes them through a DataTable-to-Recordset
' conversion. BtnCheck shows a per-account breakdown in a separate dialog. Closing the form quits
' Excel and releases its COM reference.
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Imports System.IO
Public Class Form2

    ''' <summary>
    ''' Created when the form is constructed, so Excel starts with the form and lives until
    ''' FormClosed quits it.
    ''' </summary>
    Dim exl As New Excel.Application()

    ''' <summary>
    ''' Builds a disconnected in-memory ADO Recordset with one field per DataTable column and one
    ''' record per row, so Excel's CopyFromRecordset can paste the whole table in a single call.
    ''' </summary>
    Private Function ConvertToRecordset(ByVal inTable As DataTable) As ADODB.Recordset
        Dim result As New ADODB.Recordset()
        ' A recordset with no connection and no source needs a client-side cursor to hold rows in
        ' memory.
        result.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        Dim result_Fields As ADODB.Fields = result.Fields
        Dim inColumns As System.Data.DataColumnCollection = inTable.Columns
        Dim inColumn As DataColumn
        For Each inColumn In inColumns
            ' Field type comes from TranslateType, and nullable columns are flagged so DBNull
            ' values can be stored.
            result_Fields.Append(inColumn.ColumnName, TranslateType(inColumn.DataType), inColumn.MaxLength, IIf(inColumn.AllowDBNull, ADODB.FieldAttributeEnum.adFldIsNullable, ADODB.FieldAttributeEnum.adFldUnspecified))
        Next
        ' Missing source and connection make this a standalone recordset; an optimistic lock lets
        ' AddNew and field assignment write to it.
        result.Open(System.Reflection.Missing.Value, System.Reflection.Missing.Value, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic, 0)
        Dim inRow As DataRow
        Dim i As Integer
        For Each inRow In inTable.Rows
            ' Appends an empty record and makes it current, so the field assignments below fill
            ' that new record.
            result.AddNew(System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            For i = 0 To inColumns.Count - 1
                ' Copies by ordinal, which works because fields were appended in the same order as
                ' inColumns.
                result_Fields(i).Value = inRow(i)
            Next
        Next
        ' CopyFromRecordset starts at the current record, which AddNew left on the last one.
        If Not result.EOF Then result.MoveFirst()
        Return result
    End Function

    ''' <summary>
    ''' Matches on the full .NET type name; any type not listed, such as System.Guid, falls through
    ''' to adVarChar like String.
    ''' </summary>
    Private Function TranslateType(ByVal columnType As Type) As ADODB.DataTypeEnum
        Select Case columnType.UnderlyingSystemType.ToString()
            Case "System.Boolean"
                Return ADODB.DataTypeEnum.adBoolean

            Case "System.Byte"
                Return ADODB.DataTypeEnum.adUnsignedTinyInt

            Case "System.Char"
                Return ADODB.DataTypeEnum.adChar

            Case "System.DateTime"
                Return ADODB.DataTypeEnum.adDate

            Case "System.Decimal"
                Return ADODB.DataTypeEnum.adCurrency

            Case "System.Double"
                Return ADODB.DataTypeEnum.adDouble

            Case "System.Int16"
                Return ADODB.DataTypeEnum.adSmallInt

            Case "System.Int32"
                Return ADODB.DataTypeEnum.adInteger

            Case "System.Int64"
                Return ADODB.DataTypeEnum.adBigInt

            Case "System.SByte"
                Return ADODB.DataTypeEnum.adTinyInt

            Case "System.Single"
                Return ADODB.DataTypeEnum.adSingle

            Case "System.UInt16"
                Return ADODB.DataTypeEnum.adUnsignedSmallInt

            Case "System.UInt32"
                Return ADODB.DataTypeEnum.adUnsignedInt

            Case "System.UInt64"
                Return ADODB.DataTypeEnum.adUnsignedBigInt

            Case "System.String"
                Return ADODB.DataTypeEnum.adVarChar

            Case Else
                Return ADODB.DataTypeEnum.adVarChar
        End Select
    End Function

    ''' <summary>
    ''' Marshal.ReleaseComObject returns the wrapper's remaining reference count, so the loop
    ''' repeats until it reaches zero. Any exception from the call is swallowed, and ByRef lets the
    ''' caller's variable be set to Nothing.
    ''' </summary>
    Private Sub ReleaseComObject(ByRef Reference As Object)
        Try
            Do While System.Runtime.InteropServices.Marshal.ReleaseComObject(Reference) > 0
                ' does nothing more than decrement a reference counter
            Loop
        Catch
            ' ok! we've just freed it
        Finally
            ' just to let VB.Net know this reference is now invalid.
            Reference = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Quits Excel before dropping the last COM reference so the process is closed rather than left
    ''' running in the background.
    ''' </summary>
    Private Sub Form2_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        exl.Quit()
        ReleaseComObject(exl)
    End Sub

    Private Sub Form2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Makes number and date formatting on this thread follow en-US conventions while the form
        ' works with Excel.
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
        exl.Visible = False
        exl.WindowState = Microsoft.Office.Interop.Excel.XlWindowState.xlNormal
        ' Defaults the period selectors to the current month and year.
        NudMonth.Value = Date.Now.Month
        NudYear.Value = Date.Now.Year
        sqlconn.ConnectionString = Configuration.GetSqlConnString()
    End Sub

    Private Sub BtnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLoad.Click
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TbxExcelPath.Text = OpenFileDialog1.FileName
            If File.Exists(TbxExcelPath.Text) Then
                ' Opened workbooks become the active workbook, whose first sheet ProcessASC writes
                ' to.
                exl.Workbooks.Open(Path.GetFullPath(TbxExcelPath.Text))
                ' Disabling the button limits the form to one workbook open through this dialog.
                BtnLoad.Enabled = False
                exl.Visible = True
            Else
                MsgBox("File not Exist.")
            End If
        End If
    End Sub

    Private Sub BtnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        ' Close raises FormClosed, which quits Excel, before Form1 is shown again.
        Me.Close()
        Form1.Visible = True
    End Sub

    Private Sub BtnProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnProcess.Click
        Try
            ' ProcessASC needs an open workbook to write into. Exit Sub still runs Finally, and
            ' SqlConnection.Close does nothing on a connection that is not open.
            If exl.Workbooks.Count = 0 Then
                MsgBox("กรุณาเปิดไฟล์ Excel ขึ้นมาก่อน")
                Exit Sub
            End If
            ' Opened here and closed in Finally, so the connection stays open for the whole of
            ' ProcessASC, including when it throws.
            sqlconn.Open()
            Me.Cursor = Cursors.WaitCursor
            exl.Cursor = Excel.XlMousePointer.xlWait

            'Call Main Process Function
            ProcessASC()

            Me.Cursor = Cursors.Default
            exl.Cursor = Excel.XlMousePointer.xlDefault
            MsgBox("ดำเนินการเรียบร้อยแล้ว กรุณาตรวจสอบความถูกต้อง")
        Catch ex As Exception
            ' On failure the wait cursors are reset here, because the reset after ProcessASC is
            ' skipped.
            MsgBox(ex.Message)
            Me.Cursor = Cursors.Default
            exl.Cursor = Excel.XlMousePointer.xlDefault
        Finally
            sqlconn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Queries one net balance per old account number for the chosen month and pastes the side and
    ''' amount into columns F and G from row 11. The LEFT JOIN from GL_CHART_OLD keeps accounts with
    ''' no journal items, giving them 0 and type D. Example: DR 500 and CR 800 sum to -300, giving
    ''' GL_TYPE C and TR_AMT 300.
    ''' </summary>
    Private Sub ProcessASC()
        Dim CurrentYear As String = NudYear.Value.ToString
        Dim CurrentMonth As String = NudMonth.Value.ToString

        Dim da As New SqlDataAdapter()
        da.SelectCommand = sqlconn.CreateCommand()
        da.SelectCommand.CommandText = " " & _
                                        "SELECT SUBSTRING(CO.OLD_NO,1,6) OLD_NO,CO.OLD_NAME,CASE WHEN SUM(ISNULL(DR,0)-ISNULL(CR,0)) < 0 THEN 'C' ELSE 'D' END GL_TYPE, " & _
                                        " 	ABS(SUM(ISNULL(DR,0)-ISNULL(CR,0))) TR_AMT,  " & _
                                        " 	CASE WHEN SUM(ISNULL(DR,0)-ISNULL(CR,0)) < 0 THEN ABS(SUM(ISNULL(DR,0)-ISNULL(CR,0))) ELSE 0 END TR_CREDIT, " & _
                                        " 	CASE WHEN SUM(ISNULL(DR,0)-ISNULL(CR,0)) < 0 THEN 0 ELSE ABS(SUM(ISNULL(DR,0)-ISNULL(CR,0))) END TR_DEBIT, " & _
                                        " 	CASE WHEN @CSM_TYPE = 'A' AND CO.T9 = '' THEN 'OTHER' " & _
                                        " 	     WHEN @CSM_TYPE = 'B' AND CO.T9 = '' THEN 'THCSM' END T9,ISNULL(CH.CONVERS,'SGDPL') CONVERS " & _
                                        " FROM GL_CHART_OLD CO LEFT JOIN  " & _
                                        " 	(SELECT *, CASE WHEN @CSM_TYPE = 'A' AND SUBSTRING(ACC_NO,1,1) IN ('1','2') THEN 'SGDBS' " & _
                                        " 	     WHEN @CSM_TYPE = 'A' AND SUBSTRING(ACC_NO,1,1) <> '1' AND SUBSTRING(ACC_NO,1,1) <> '2' THEN 'SGDPL' " & _
                                        " 	     WHEN @CSM_TYPE = 'B' AND SUBSTRING(ACC_NO,1,1) IN ('1','2') THEN 'THBBS' " & _
                                        " 	     WHEN @CSM_TYPE = 'B' AND SUBSTRING(ACC_NO,1,1) NOT IN ('1','2') THEN 'THBPL' END CONVERS " & _
                                        " 	 FROM GL_CHART WHERE ACC_YEAR = @YEAR AND ACC_TYPE = '0' AND ASC_NO <> '0000') CH ON CH.OLD_NO = CO.OLD_NO  " & _
                                        " 	LEFT JOIN " & _
                                        " 	( " & _
                                        " 		SELECT ACC_NO,ISNULL(GLR01B.DR,0) DR,ISNULL(GLR01B.CR,0) CR " & _
                                        " 		FROM  " & _
                                        " 		(SELECT ACC_NO, SUM(CASE WHEN DEBIT_CREDIT = 1 THEN AMOUNT ELSE 0 END) DR, " & _
                                        " 		 SUM(CASE WHEN DEBIT_CREDIT <> 1 THEN AMOUNT ELSE 0 END) CR " & _
                                        " 		 FROM GL_JOURNAL_ITEM JI " & _
                                        " 		WHERE BOOK_YEAR = @YEAR " & _
                                        " 			AND BOOK_MONTH = @BMONTH " & _
                                        " 		GROUP BY ACC_NO) GLR01B  " & _
                                        " 	 ) TB  ON CH.ACC_NO = TB.ACC_NO  " & _
                                        " GROUP BY CO.OLD_NO,CO.OLD_NAME,CO.T9,CH.CONVERS " & _
                                        " ORDER BY CO.OLD_NO "
        ' Parameter values are sent as strings taken from the numeric selectors.
        da.SelectCommand.Parameters.AddWithValue("@BMONTH", CurrentMonth)
        da.SelectCommand.Parameters.AddWithValue("@YEAR", CurrentYear)
        ' CSM_TYPE picks the CONVERS and T9 labels in the query: A when RdoTypeA is checked,
        ' otherwise B.
        da.SelectCommand.Parameters.AddWithValue("@CSM_TYPE", IIf(RdoTypeA.Checked, "A", "B"))
        Dim rsm As ADODB.Recordset
        Dim dt As New DataTable
        ' Worksheets on the Application refers to the active workbook, so this is the first sheet
        ' of the file opened by BtnLoad.
        Dim ws1 As Excel.Worksheet = exl.Worksheets(1)
        ws1.Select()
        ' Clears the previous output block so values from an earlier, longer run do not remain
        ' below the new rows.
        ws1.Range("F11", "G152").ClearContents()
        dt.Clear()
        da.Fill(dt)
        ' After these removals only GL_TYPE and TR_AMT remain, in that order, which maps them to
        ' columns F and G.
        dt.Columns.Remove("OLD_NO")
        dt.Columns.Remove("OLD_NAME")
        dt.Columns.Remove("TR_CREDIT")
        dt.Columns.Remove("TR_DEBIT")
        dt.Columns.Remove("T9")
        dt.Columns.Remove("CONVERS")
        rsm = ConvertToRecordset(dt)
        ' CopyFromRecordset writes data rows only, with no header, starting at F11.
        ws1.Range("F11").CopyFromRecordset(rsm)
    End Sub

    ''' <summary>
    ''' Runs a per-journal-account version of the balance query without grouping and shows the rows
    ''' in an ASC_CHECK dialog for comparison.
    ''' </summary>
    Private Sub BtnCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCheck.Click

        Try


            Dim CurrentMonth As String = NudMonth.Value.ToString
            Dim CurrentYear As String = NudYear.Value.ToString

            Dim da As New SqlDataAdapter()
            da.SelectCommand = sqlconn.CreateCommand()
            ' The RIGHT JOIN keeps every account with journal items in the month even when it has
            ' no chart match, leaving the CO columns null. Here a zero balance is typed C, because
            ' the test is <= 0.
            da.SelectCommand.CommandText = " " & _
                                            "SELECT TB.ACC_NO,CO.OLD_NO FULL_OLD_NO,SUBSTRING(CO.OLD_NO,1,6) OLD_NO,CO.OLD_NAME,CASE WHEN ISNULL(DR,0)-ISNULL(CR,0) <= 0 THEN 'C' ELSE 'D' END GL_TYPE, " & _
                                            " 	ABS(ISNULL(DR,0)-ISNULL(CR,0)) TR_AMT,  " & _
                                            " 	CASE WHEN ISNULL(DR,0)-ISNULL(CR,0) <= 0 THEN ABS(ISNULL(DR,0)-ISNULL(CR,0)) ELSE 0 END TR_CREDIT, " & _
                                            " 	CASE WHEN ISNULL(DR,0)-ISNULL(CR,0) <= 0 THEN 0 ELSE ABS(ISNULL(DR,0)-ISNULL(CR,0)) END TR_DEBIT " & _
                                            " FROM GL_CHART_OLD CO LEFT JOIN  " & _
                                            " 	(SELECT * FROM GL_CHART WHERE ACC_YEAR = @YEAR AND ACC_TYPE = '0' AND ASC_NO <> '0000') CH ON CH.OLD_NO = CO.OLD_NO  " & _
                                            " 	RIGHT JOIN " & _
                                            " 	( " & _
                                            " 		SELECT ACC_NO,ISNULL(GLR01B.DR,0) DR,ISNULL(GLR01B.CR,0) CR " & _
                                            " 		FROM  " & _
                                            " 		(SELECT ACC_NO, SUM(CASE WHEN DEBIT_CREDIT = 1 THEN AMOUNT ELSE 0 END) DR, " & _
                                            " 		 SUM(CASE WHEN DEBIT_CREDIT <> 1 THEN AMOUNT ELSE 0 END) CR " & _
                                            " 		 FROM GL_JOURNAL_ITEM JI " & _
                                            " 		WHERE BOOK_YEAR = @YEAR " & _
                                            " 			AND BOOK_MONTH = @BMONTH " & _
                                            " 		GROUP BY ACC_NO) GLR01B  " & _
                                            " 	 ) TB  ON CH.ACC_NO = TB.ACC_NO  " & _
                                            " ORDER BY CO.OLD_NO,TB.ACC_NO "
            da.SelectCommand.Parameters.AddWithValue("@BMONTH", CurrentMonth)
            da.SelectCommand.Parameters.AddWithValue("@YEAR", CurrentYear)
            da.SelectCommand.Parameters.AddWithValue("@CSM_TYPE", IIf(RdoTypeA.Checked, "A", "B"))
            Dim f As New ASC_CHECK
            ' sqlconn is not opened in this handler, and SqlDataAdapter.Fill opens and closes a
            ' closed connection itself.
            da.Fill(f.dt)
            ' ShowDialog blocks until the check dialog is closed.
            f.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
