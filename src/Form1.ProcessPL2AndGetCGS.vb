' Loads profit and loss rows from the PL_SELECT stored procedure into five Excel worksheets, one
' per branch code, for the month and year chosen on the form. It also reads one field of a GL_CGS
' row for a given year, month, branch and account. Both rely on the shared SqlConnection1 and the
' open workbook in exl. Each worksheet pass clears its cells, refills the shared table, drops
' unwanted columns, converts the table to a recordset and pastes it.
Imports Microsoft.Office.Interop

Partial Public Class Form1
#Region "Forced Liquadation"

#Region "PROFIT / LOSSFROM INVESTMENT AGAINST FORCED LIQUIDATION"


    ''' <summary>
    ''' Branch codes CSM to CSM4 map to the sheets HO, BR1, BR2, BL1 and BL2, in that order.
    ''' </summary>
    Private Sub ProcessPL2()

        Dim Month, Year As String

        ' The spinner values go to the procedure as text, for example "3" for March.
        Month = NudMonth.Value.ToString

        Year = NudYear.Value.ToString

        Dim ListMonth(11) As String
        ListMonth(0) = "JANUARY"
        ListMonth(1) = "FEBRUARY"
        ListMonth(2) = "MARCH"
        ListMonth(3) = "APRIL"
        ListMonth(4) = "MAY"
        ListMonth(5) = "JUNE"
        ListMonth(6) = "JULY"
        ListMonth(7) = "AUGUST"
        ListMonth(8) = "SEPTEMBER"
        ListMonth(9) = "OCTOBER"
        ListMonth(10) = "NOVEMBER"
        ListMonth(11) = "DECEMBER"

        ' One adapter serves all five branches; only the @BRANCH value changes between runs.
        Dim adp As New SqlClient.SqlDataAdapter
        adp.SelectCommand = SqlConnection1.CreateCommand
        adp.SelectCommand.CommandType = CommandType.StoredProcedure
        adp.SelectCommand.CommandText = "[PL_SELECT]"

        adp.SelectCommand.Parameters.AddWithValue("@MONTH", Month)
        adp.SelectCommand.Parameters.AddWithValue("@YEAR", Year)

        adp.SelectCommand.Parameters.Add("@BRANCH", SqlDbType.VarChar)

        Dim rs As ADODB.Recordset
        Dim TU As New DataTable

        Dim WS As Microsoft.Office.Interop.Excel.Worksheet
        WS = exl.Worksheets("PFL (HO)")

        WS.Select()

        adp.SelectCommand.Parameters.Item("@BRANCH").Value = "CSM"
        ' Only A3:D100 is cleared, so rows 1 and 2 stay and data past row 100 or column D is left
        ' in place.
        WS.Range("A3", "D100").ClearContents()
        TU.Clear()

        ' Fill re-adds the three dropped columns each run, since the adapter's default
        ' MissingSchemaAction is Add, so they must be removed again after every Fill.
        adp.Fill(TU)
        TU.Columns.Remove("GR")
        TU.Columns.Remove("ACC_WT")
        TU.Columns.Remove("ACC_AMT")
        rs = ConvertToRecordset(TU)

        ' CopyFromRecordset pastes data rows only, without headers, starting at A3.
        WS.Range("A3").CopyFromRecordset(rs)

        '/////////////////////////////////////////////////

        WS = exl.Worksheets("PFL (BR1)")

        WS.Select()
        adp.SelectCommand.Parameters.Item("@BRANCH").Value = "CSM1"
        WS.Range("A3", "D100").ClearContents()
        TU.Clear()

        adp.Fill(TU)
        TU.Columns.Remove("GR")
        TU.Columns.Remove("ACC_WT")
        TU.Columns.Remove("ACC_AMT")
        rs = ConvertToRecordset(TU)

        WS.Range("A3").CopyFromRecordset(rs)
        '/////////////////////////////////////////////////////////////////
        WS = exl.Worksheets("PFL (BR2)")
        WS.Select()

        adp.SelectCommand.Parameters.Item("@BRANCH").Value = "CSM2"

        WS.Range("A3", "D100").ClearContents()
        TU.Clear()

        adp.Fill(TU)
        TU.Columns.Remove("GR")
        TU.Columns.Remove("ACC_WT")
        TU.Columns.Remove("ACC_AMT")
        rs = ConvertToRecordset(TU)

        WS.Range("A3").CopyFromRecordset(rs)


        '/////////////////////////////////////////////////
        WS = exl.Worksheets("PFL (BL1)")

        WS.Select()
        adp.SelectCommand.Parameters.Item("@BRANCH").Value = "CSM3"
        WS.Range("A3", "D100").ClearContents()
        TU.Clear()

        adp.Fill(TU)
        TU.Columns.Remove("GR")
        TU.Columns.Remove("ACC_WT")
        TU.Columns.Remove("ACC_AMT")
        rs = ConvertToRecordset(TU)

        WS.Range("A3").CopyFromRecordset(rs)
        '/////////////////////////////////////////////////////////////////
        WS = exl.Worksheets("PFL (BL2)")
        WS.Select()

        adp.SelectCommand.Parameters.Item("@BRANCH").Value = "CSM4"
        WS.Range("A3", "D100").ClearContents()
        TU.Clear()

        adp.Fill(TU)
        TU.Columns.Remove("GR")
        TU.Columns.Remove("ACC_WT")
        TU.Columns.Remove("ACC_AMT")
        rs = ConvertToRecordset(TU)

        WS.Range("A3").CopyFromRecordset(rs)

    End Sub

#End Region

    ''' <summary>
    ''' Returns the named column of the first matching row as text, or "" when no row matches or the
    ''' value reads as zero. Field must be one of the five selected columns, or the lookup throws.
    ''' </summary>
    Private Function GetCGS(ByVal Year As String, ByVal Month As String, ByVal Branch As String, ByVal AccNo As String, ByVal Field As String)
        Dim ValueField As String = ""

        Dim cmd As SqlClient.SqlCommand
        Dim rd As SqlClient.SqlDataReader

        cmd = SqlConnection1.CreateCommand


        cmd.CommandText = "select BRANCH, ACC_NO, DESCRIPTION, WT,AMT " & _
                          "from GL_CGS " & _
                          "where ACC_NO = @ACC_NO and  YEAR = @YEAR and MONTH = @MONTH and BRANCH = @BRANCH"

        cmd.Parameters.AddWithValue("@YEAR", Year)
        cmd.Parameters.AddWithValue("@MONTH", Month)
        cmd.Parameters.AddWithValue("@BRANCH", Branch)
        cmd.Parameters.AddWithValue("@ACC_NO", AccNo)

        ' ExecuteReader needs SqlConnection1 already open.
        rd = cmd.ExecuteReader

        If rd.Read = True Then

            ' Val reads the numeric prefix: "0.00" gives "", "125.50" stays "125.50", and
            ' non-numeric text such as a description also gives "".
            ValueField = IIf(Val(rd.Item(Field).ToString) = 0, "", rd.Item(Field).ToString)

        End If
        ' Closing the reader frees the connection for the next command.
        rd.Close()

        Return ValueField
    End Function

#End Region

End Class
