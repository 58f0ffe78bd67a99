' Fills a cost-of-goods Excel workbook for the month and year chosen in NudMonth and NudYear.
' ProcessCGS sets the heading date on the "CGS" sheet and clears its input ranges. It then has
' FillCGS fill two columns for each of five branch codes, writes closing formulas in row 65 and
' recalculates. ProcessCGS2 runs the CGS_SELECT stored procedure once per branch code and pastes
' each result onto its own sheet. GetInventory totals GL_INVENTORY rows and returns one named
' column as text.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop

Partial Public Class Form1
    Private Function ProcessCGS() As String
        Dim str As String = ""
        Dim MONTH1 As String = NudMonth.Value.ToString
        Dim YEAR1 As String = NudYear.Value.ToString

        Dim MONTHStringARR(11) As String
        MONTHStringARR(0) = "JANUARY"
        MONTHStringARR(1) = "FEBRUARY"
        MONTHStringARR(2) = "MARCH"
        MONTHStringARR(3) = "APRIL"
        MONTHStringARR(4) = "MAY"
        MONTHStringARR(5) = "JUNE"
        MONTHStringARR(6) = "JULY"
        MONTHStringARR(7) = "AUGUST"
        MONTHStringARR(8) = "SEPTEMBER"
        MONTHStringARR(9) = "OCTOBER"
        MONTHStringARR(10) = "NOVEMBER"
        MONTHStringARR(11) = "DECEMBER"

        Dim exsheet As Excel.Worksheet
        exsheet = exl.Worksheets("CGS")
        exsheet.Select()

        With exsheet.Range("C3")

            ' Month picks its name by zero-based index, and DaysInMonth supplies the last day, so
            ' month 2 in a leap year gives "AT  FEBRUARY  29," followed by the year.
            .Value = "AT  " + MONTHStringARR(Val(MONTH1) - 1) + "  " & _
                DateTime.DaysInMonth(Val(YEAR1), Val(MONTH1)) & "," & YEAR1

        End With

        ' These blocks are cleared before FillCGS runs so that values left from an earlier month
        ' cannot survive in cells the new month leaves empty.
        exsheet.Range("D7:M7").ClearContents()
        exsheet.Range("D9:M30").ClearContents()
        exsheet.Range("D33:M34").ClearContents()

        exsheet.Range("D40:M54").ClearContents()
        exsheet.Range("D55:M56").ClearContents()
        exsheet.Range("D59:M59").ClearContents()

        exsheet.Range("D62:M63").ClearContents()
        exsheet.Range("D67:M67").ClearContents()


        ' Each call gets two adjacent columns and a branch code, so the five calls cover D through
        ' M, the same span cleared above.
        FillCGS(exsheet, "D", "E", YEAR1, MONTH1, "CSM")
        FillCGS(exsheet, "F", "G", YEAR1, MONTH1, "CSM1")
        FillCGS(exsheet, "H", "I", YEAR1, MONTH1, "CSM2")
        FillCGS(exsheet, "J", "K", YEAR1, MONTH1, "CSM3")
        FillCGS(exsheet, "L", "M", YEAR1, MONTH1, "CSM4")

        ' Each column's row 65 becomes row 61 plus row 62 minus row 63. The formulas are rewritten
        ' after the fills rather than cleared with the inputs.
        exsheet.Range("D65").Value = "=D61+D62-D63"
        exsheet.Range("E65").Value = "=E61+E62-E63"
        exsheet.Range("F65").Value = "=F61+F62-F63"
        exsheet.Range("G65").Value = "=G61+G62-G63"
        exsheet.Range("H65").Value = "=H61+H62-H63"
        exsheet.Range("I65").Value = "=I61+I62-I63"
        exsheet.Range("J65").Value = "=J61+J62-J63"
        exsheet.Range("K65").Value = "=K61+K62-K63"
        exsheet.Range("L65").Value = "=L61+L62-L63"
        exsheet.Range("M65").Value = "=M61+M62-M63"

        ' Recalculating makes the row 65 formulas reflect the values just written.
        exsheet.Calculate()

        Return str
    End Function

    Private Sub ProcessCGS2()
        Dim exsheet As Excel.Worksheet
        Dim MONTH1 As String = NudMonth.Value.ToString
        Dim YEAR1 As String = NudYear.Value.ToString

        ' One adapter serves all five sheets, and only @BRANCH changes between fills.
        Dim SqlDataAdapter1 As New SqlDataAdapter
        SqlDataAdapter1.SelectCommand = SqlConnection1.CreateCommand
        SqlDataAdapter1.SelectCommand.CommandType = CommandType.StoredProcedure
        SqlDataAdapter1.SelectCommand.CommandText() = "[CGS_SELECT]"
        SqlDataAdapter1.SelectCommand.Parameters.AddWithValue("@MONTH", MONTH1)
        SqlDataAdapter1.SelectCommand.Parameters.AddWithValue("@YEAR", YEAR1)
        ' @BRANCH is added without a value and set before each Fill.
        SqlDataAdapter1.SelectCommand.Parameters.Add("@BRANCH", SqlDbType.VarChar)
        Dim RST As ADODB.Recordset

        Dim dt1 As New DataTable

        exsheet = exl.Worksheets("CGS (HO)")
        exsheet.Select()
        SqlDataAdapter1.SelectCommand.Parameters("@BRANCH").Value = "CSM"

        ' A3:D100 is emptied so the pasted block does not mix with the previous run's rows.
        exsheet.Range("A3", "D100").ClearContents()

        ' Clear drops the rows from the last fill. The next Fill adds back the four removed
        ' columns under the adapter's default schema handling, so the removals below succeed
        ' again.
        dt1.Clear()
        SqlDataAdapter1.Fill(dt1)
        ' Dropping these four columns leaves only the columns meant to be pasted from A3.
        dt1.Columns.Remove("GR")
        dt1.Columns.Remove("SGR")
        dt1.Columns.Remove("ACC_WT")
        dt1.Columns.Remove("ACC_AMT")
        RST = ConvertToRecordset(dt1)
        exsheet.Range("A3").CopyFromRecordset(RST)

        exsheet = exl.Worksheets("CGS (BR1)")
        exsheet.Select()
        SqlDataAdapter1.SelectCommand.Parameters("@BRANCH").Value = "CSM1"

        exsheet.Range("A3", "D100").ClearContents()

        dt1.Clear()
        SqlDataAdapter1.Fill(dt1)
        dt1.Columns.Remove("GR")
        dt1.Columns.Remove("SGR")
        dt1.Columns.Remove("ACC_WT")
        dt1.Columns.Remove("ACC_AMT")
        RST = ConvertToRecordset(dt1)
        exsheet.Range("A3").CopyFromRecordset(RST)

        exsheet = exl.Worksheets("CGS (BR2)")
        exsheet.Select()
        SqlDataAdapter1.SelectCommand.Parameters("@BRANCH").Value = "CSM2"

        exsheet.Range("A3", "D100").ClearContents()

        dt1.Clear()
        SqlDataAdapter1.Fill(dt1)
        dt1.Columns.Remove("GR")
        dt1.Columns.Remove("SGR")
        dt1.Columns.Remove("ACC_WT")
        dt1.Columns.Remove("ACC_AMT")
        RST = ConvertToRecordset(dt1)
        exsheet.Range("A3").CopyFromRecordset(RST)

        exsheet = exl.Worksheets("CGS (BL1)")
        exsheet.Select()
        SqlDataAdapter1.SelectCommand.Parameters("@BRANCH").Value = "CSM3"

        exsheet.Range("A3", "D100").ClearContents()

        dt1.Clear()
        SqlDataAdapter1.Fill(dt1)
        dt1.Columns.Remove("GR")
        dt1.Columns.Remove("SGR")
        dt1.Columns.Remove("ACC_WT")
        dt1.Columns.Remove("ACC_AMT")
        RST = ConvertToRecordset(dt1)
        exsheet.Range("A3").CopyFromRecordset(RST)

        exsheet = exl.Worksheets("CGS (BL2)")
        exsheet.Select()
        SqlDataAdapter1.SelectCommand.Parameters("@BRANCH").Value = "CSM4"

        exsheet.Range("A3", "D100").ClearContents()

        dt1.Clear()
        SqlDataAdapter1.Fill(dt1)
        dt1.Columns.Remove("GR")
        dt1.Columns.Remove("SGR")
        dt1.Columns.Remove("ACC_WT")
        dt1.Columns.Remove("ACC_AMT")
        RST = ConvertToRecordset(dt1)
        exsheet.Range("A3").CopyFromRecordset(RST)

    End Sub

    Private Function GetInventory(ByVal Year As String, ByVal Month As String, ByVal Type As String, ByVal MatABV As String, ByVal Field As String)
        Dim str As String = ""
        Dim sqlCmd As SqlCommand
        Dim sqlRead As SqlDataReader
        sqlCmd = SqlConnection1.CreateCommand
        ' Without a GROUP BY, the query returns exactly one row. The CASE returns 0 instead of
        ' dividing by a zero balance; otherwise UNIT_PRICE is AMOUNT / BAL_WT, for example 500 /
        ' 20 = 25.
        sqlCmd.CommandText = " SELECT SUM(ISNULL(IN_WT,0)) IN_WT,SUM(ISNULL(OUT_WT,0)) OUT_WT,SUM(ISNULL(BAL_WT,0)) BAL_WT, SUM(ISNULL(AMOUNT,0)) AMOUNT,  " & _
             " " & vbTab & "CASE WHEN SUM(ISNULL(BAL_WT,0)) = 0 THEN 0 ELSE SUM(ISNULL(AMOUNT,0))/SUM(ISNULL(BAL_WT,0)) END UNIT_PRICE " & _
             " FROM GL_INVENTORY" & _
             " WHERE [YEAR] = @YEAR AND [MONTH]= @MONTH and MAT_TYPE = @MAT_TYPE and MAT_ABV = @MAT_ABV "
        sqlCmd.Parameters.AddWithValue("@YEAR", Year)
        sqlCmd.Parameters.AddWithValue("@MONTH", Month)
        sqlCmd.Parameters.AddWithValue("@MAT_TYPE", Type)
        sqlCmd.Parameters.AddWithValue("@MAT_ABV", MatABV)
        ' ExecuteReader needs SqlConnection1 to be open already.
        sqlRead = sqlCmd.ExecuteReader
        If sqlRead.Read Then
            ' Field must name one of the five result columns. A zero total, or a NULL sum when no
            ' rows match, yields "", so the caller gets a blank instead of 0.
            str = IIf(Val(sqlRead.Item(Field).ToString) = 0, "", sqlRead.Item(Field).ToString)
        End If
        ' Closing the reader frees the connection for the next command.
        sqlRead.Close()
        Return str
    End Function
End Class
