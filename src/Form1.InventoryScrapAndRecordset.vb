Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop

Partial Public Class Form1
    ''' <summary>
    ''' Month must be a plain decimal string from "1" to "12", as NudMonth.Value.ToString gives; it
    ''' picks three adjacent columns for credit, debit and balance, moving three columns per month.
    ''' For example, month 1 gives D/E/F and month 8 gives Y/Z/AA. Any other text leaves all three
    ''' letters empty, and no case matches.
    ''' </summary>
    Private Sub FillInventory(ByVal sheet As Excel.Worksheet, ByVal Year As String, ByVal Month As String)
        Dim sCRCell As String = ""
        Dim sEGCell As String = ""
        Dim sBALCell As String = ""
        Select Case Month
            Case "1"
                sCRCell = "D"
                sEGCell = "E"
                sBALCell = "F"
            Case "2"
                sCRCell = "G"
                sEGCell = "H"
                sBALCell = "I"
            Case "3"
                sCRCell = "J"
                sEGCell = "K"
                sBALCell = "L"
            Case "4"
                sCRCell = "M"
                sEGCell = "N"
                sBALCell = "O"
            Case "5"
                sCRCell = "P"
                sEGCell = "Q"
                sBALCell = "R"
            Case "6"
                sCRCell = "S"
                sEGCell = "T"
                sBALCell = "U"
            Case "7"
                sCRCell = "V"
                sEGCell = "W"
                sBALCell = "X"
            Case "8"
                sCRCell = "Y"
                sEGCell = "Z"
                sBALCell = "AA"
            Case "9"
                sCRCell = "AB"
                sEGCell = "AC"
                sBALCell = "AD"
            Case "10"
                sCRCell = "AE"
                sEGCell = "AF"
                sBALCell = "AG"
            Case "11"
                sCRCell = "AH"
                sEGCell = "AI"
                sBALCell = "AJ"
            Case "12"
                sCRCell = "AK"
                sEGCell = "AL"
                sBALCell = "AM"
        End Select
        'coil & sheets
        sheet.Range(sCRCell & "8").Value = GetInventory(Year, Month, "COIL & SHEETS", "CR", "IN_WT")
        sheet.Range(sEGCell & "8").Value = GetInventory(Year, Month, "COIL & SHEETS", "CR", "OUT_WT")
        sheet.Range(sBALCell & "8").Value = GetInventory(Year, Month, "COIL & SHEETS", "CR", "BAL_WT")
        sheet.Range(sBALCell & "9").Value = GetInventory(Year, Month, "COIL & SHEETS", "CR", "AMOUNT")
        sheet.Range(sBALCell & "10").Value = GetInventory(Year, Month, "COIL & SHEETS", "CR", "UNIT_PRICE")

        sheet.Range(sCRCell & "13").Value = GetInventory(Year, Month, "COIL & SHEETS", "EG", "IN_WT")
        sheet.Range(sEGCell & "13").Value = GetInventory(Year, Month, "COIL & SHEETS", "EG", "OUT_WT")
        sheet.Range(sBALCell & "13").Value = GetInventory(Year, Month, "COIL & SHEETS", "EG", "BAL_WT")
        sheet.Range(sBALCell & "14").Value = GetInventory(Year, Month, "COIL & SHEETS", "EG", "AMOUNT")
        sheet.Range(sBALCell & "15").Value = GetInventory(Year, Month, "COIL & SHEETS", "EG", "UNIT_PRICE")

        sheet.Range(sCRCell & "18").Value = GetInventory(Year, Month, "COIL & SHEETS", "GI", "IN_WT")
        sheet.Range(sEGCell & "18").Value = GetInventory(Year, Month, "COIL & SHEETS", "GI", "OUT_WT")
        sheet.Range(sBALCell & "18").Value = GetInventory(Year, Month, "COIL & SHEETS", "GI", "BAL_WT")
        sheet.Range(sBALCell & "19").Value = GetInventory(Year, Month, "COIL & SHEETS", "GI", "AMOUNT")
        sheet.Range(sBALCell & "20").Value = GetInventory(Year, Month, "COIL & SHEETS", "GI", "UNIT_PRICE")

        sheet.Range(sCRCell & "23").Value = GetInventory(Year, Month, "COIL & SHEETS", "HR", "IN_WT")
        sheet.Range(sEGCell & "23").Value = GetInventory(Year, Month, "COIL & SHEETS", "HR", "OUT_WT")
        sheet.Range(sBALCell & "23").Value = GetInventory(Year, Month, "COIL & SHEETS", "HR", "BAL_WT")
        sheet.Range(sBALCell & "24").Value = GetInventory(Year, Month, "COIL & SHEETS", "HR", "AMOUNT")
        sheet.Range(sBALCell & "25").Value = GetInventory(Year, Month, "COIL & SHEETS", "HR", "UNIT_PRICE")

        sheet.Range(sCRCell & "28").Value = GetInventory(Year, Month, "COIL & SHEETS", "OT", "IN_WT")
        sheet.Range(sEGCell & "28").Value = GetInventory(Year, Month, "COIL & SHEETS", "OT", "OUT_WT")
        sheet.Range(sBALCell & "28").Value = GetInventory(Year, Month, "COIL & SHEETS", "OT", "BAL_WT")
        sheet.Range(sBALCell & "29").Value = GetInventory(Year, Month, "COIL & SHEETS", "OT", "AMOUNT")
        sheet.Range(sBALCell & "30").Value = GetInventory(Year, Month, "COIL & SHEETS", "OT", "UNIT_PRICE")

        'cut steels
        sheet.Range(sCRCell & "42").Value = GetInventory(Year, Month, "CUT STEELS", "CR", "IN_WT")
        sheet.Range(sEGCell & "42").Value = GetInventory(Year, Month, "CUT STEELS", "CR", "OUT_WT")
        sheet.Range(sBALCell & "42").Value = GetInventory(Year, Month, "CUT STEELS", "CR", "BAL_WT")
        sheet.Range(sBALCell & "43").Value = GetInventory(Year, Month, "CUT STEELS", "CR", "AMOUNT")
        sheet.Range(sBALCell & "44").Value = GetInventory(Year, Month, "CUT STEELS", "CR", "UNIT_PRICE")

        sheet.Range(sCRCell & "47").Value = GetInventory(Year, Month, "CUT STEELS", "EG", "IN_WT")
        sheet.Range(sEGCell & "47").Value = GetInventory(Year, Month, "CUT STEELS", "EG", "OUT_WT")
        sheet.Range(sBALCell & "47").Value = GetInventory(Year, Month, "CUT STEELS", "EG", "BAL_WT")
        sheet.Range(sBALCell & "48").Value = GetInventory(Year, Month, "CUT STEELS", "EG", "AMOUNT")
        sheet.Range(sBALCell & "49").Value = GetInventory(Year, Month, "CUT STEELS", "EG", "UNIT_PRICE")

        sheet.Range(sCRCell & "52").Value = GetInventory(Year, Month, "CUT STEELS", "GI", "IN_WT")
        sheet.Range(sEGCell & "52").Value = GetInventory(Year, Month, "CUT STEELS", "GI", "OUT_WT")
        sheet.Range(sBALCell & "52").Value = GetInventory(Year, Month, "CUT STEELS", "GI", "BAL_WT")
        sheet.Range(sBALCell & "53").Value = GetInventory(Year, Month, "CUT STEELS", "GI", "AMOUNT")
        sheet.Range(sBALCell & "54").Value = GetInventory(Year, Month, "CUT STEELS", "GI", "UNIT_PRICE")

        sheet.Range(sCRCell & "57").Value = GetInventory(Year, Month, "CUT STEELS", "HR", "IN_WT")
        sheet.Range(sEGCell & "57").Value = GetInventory(Year, Month, "CUT STEELS", "HR", "OUT_WT")
        sheet.Range(sBALCell & "57").Value = GetInventory(Year, Month, "CUT STEELS", "HR", "BAL_WT")
        sheet.Range(sBALCell & "58").Value = GetInventory(Year, Month, "CUT STEELS", "HR", "AMOUNT")
        sheet.Range(sBALCell & "59").Value = GetInventory(Year, Month, "CUT STEELS", "HR", "UNIT_PRICE")

        sheet.Range(sCRCell & "62").Value = GetInventory(Year, Month, "CUT STEELS", "OT", "IN_WT")
        sheet.Range(sEGCell & "62").Value = GetInventory(Year, Month, "CUT STEELS", "OT", "OUT_WT")
        sheet.Range(sBALCell & "62").Value = GetInventory(Year, Month, "CUT STEELS", "OT", "BAL_WT")
        sheet.Range(sBALCell & "63").Value = GetInventory(Year, Month, "CUT STEELS", "OT", "AMOUNT")
        sheet.Range(sBALCell & "64").Value = GetInventory(Year, Month, "CUT STEELS", "OT", "UNIT_PRICE")

    End Sub
    ''' <summary>
    ''' Year and month come from the numeric controls at the time of the call. The returned value is
    ''' the empty string set on the first line, since nothing here changes sBranch.
    ''' </summary>
    Private Function ProcessInventory() As String
        Dim sBranch As String = ""
        Dim sMonth As String = NudMonth.Value.ToString
        Dim sYear As String = NudYear.Value.ToString
        Dim ws As Excel.Worksheet

        ws = exl.Worksheets("INVENTORY")
        ' The worksheet is activated before its cells are written, so the user sees the sheet
        ' being filled.
        ws.Select()
        FillInventory(ws, sYear, sMonth)

        Return sBranch
    End Function
    ''' <summary>
    ''' Field selects one of the two aliased sums, OUT_WT or IN_WT, so it must match an alias in the
    ''' query text. The query still reads both sums, and only the chosen one is returned.
    ''' </summary>
    Private Function GetScrap(ByVal Year As String, ByVal Month As String, ByVal Branch As String, ByVal Field As String)
        Dim strValue As String = ""
        Dim mySqlCmd As SqlCommand = SqlConnection1.CreateCommand
        ' An aggregate with no GROUP BY always returns exactly one row. This is true even when no
        ' scrap rows match, and in that case both sums are NULL. ISNULL treats a NULL weight on a
        ' matching row as zero.
        mySqlCmd.CommandText = " SELECT SUM(ISNULL(OUT_WT,0)) OUT_WT, SUM(ISNULL(IN_WT,0)) IN_WT " & _
                                "  FROM GL_SCRAP WHERE BRANCH = @BRANCH and YEAR = @YEAR and MONTH = @MONTH"
        ' Parameter order does not matter because SqlClient binds parameters by name. Year and
        ' month are sent as strings, and the server converts them against the column types.
        mySqlCmd.Parameters.AddWithValue("@YEAR", Year)
        mySqlCmd.Parameters.AddWithValue("@MONTH", Month)
        mySqlCmd.Parameters.AddWithValue("@BRANCH", Branch)
        ' SqlConnection1 must already be open, because ExecuteReader needs an open connection.
        Dim MySqlReader As SqlDataReader = mySqlCmd.ExecuteReader()
        If MySqlReader.Read Then
            ' Zero and NULL both become an empty string, so the cell is left blank instead of
            ' showing 0. A NULL sum gives "" from ToString, and Val("") is 0. A total of 12.5 is
            ' returned as the text "12.5".
            strValue = IIf(Val(MySqlReader(Field).ToString) = 0, "", MySqlReader(Field).ToString)
        End If
        ' The reader is closed before returning because each later GetScrap call opens another
        ' reader on the same connection.
        MySqlReader.Close()
        Return strValue
    End Function
    Private Sub FillScrap(ByVal sheet As Excel.Worksheet, ByVal Year As String, ByVal Month As String)
        ' Each month has one row, offset from row 6. For example, month 1 writes row 7 and month
        ' 12 writes row 18.
        Dim iRow As String = (6 + Val(Month)).ToString
        ' Each branch takes a pair of columns, out weight then in weight. The pairs start four
        ' columns apart: C, G, K, O and S. Every cell costs its own query, so each branch is
        ' queried twice.
        sheet.Range("C" & iRow).Value = GetScrap(Year, Month, "CSM", "OUT_WT")
        sheet.Range("D" & iRow).Value = GetScrap(Year, Month, "CSM", "IN_WT")

        sheet.Range("G" & iRow).Value = GetScrap(Year, Month, "CSM1", "OUT_WT")
        sheet.Range("H" & iRow).Value = GetScrap(Year, Month, "CSM1", "IN_WT")

        sheet.Range("K" & iRow).Value = GetScrap(Year, Month, "CSM2", "OUT_WT")
        sheet.Range("L" & iRow).Value = GetScrap(Year, Month, "CSM2", "IN_WT")

        sheet.Range("O" & iRow).Value = GetScrap(Year, Month, "CSM3", "OUT_WT")
        sheet.Range("P" & iRow).Value = GetScrap(Year, Month, "CSM3", "IN_WT")

        sheet.Range("S" & iRow).Value = GetScrap(Year, Month, "CSM4", "OUT_WT")
        sheet.Range("T" & iRow).Value = GetScrap(Year, Month, "CSM4", "IN_WT")
    End Sub
    ''' <summary>
    ''' This follows the same steps as ProcessInventory on the SCRAP sheet, and it likewise returns
    ''' the empty string.
    ''' </summary>
    Private Function ProcessScrap() As String
        Dim sBranch As String = ""
        Dim sMonth As String = NudMonth.Value.ToString
        Dim sYear As String = NudYear.Value.ToString
        Dim ws As Excel.Worksheet

        ws = exl.Worksheets("SCRAP")
        ws.Select()
        FillScrap(ws, sYear, sMonth)

        Return sBranch
    End Function
    ''' <summary>
    ''' Builds a disconnected ADO recordset with one field per DataTable column, in column order,
    ''' and then copies every row into it. The ordinal positions of the fields therefore match the
    ''' ordinals of the DataTable columns.
    ''' </summary>
    Private Function ConvertToRecordset(ByVal inTable As DataTable) As ADODB.Recordset
        Dim result As ADODB.Recordset = New ADODB.Recordset()
        Dim outFields As ADODB.Fields

        ' A client-side cursor is set before Open so the recordset can exist with no connection or
        ' source.
        result.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        outFields = result.Fields
        Dim inColumns As DataColumnCollection = inTable.Columns
        Dim inColumn As DataColumn
        Dim ix As Integer

        ' Fields are appended while the recordset is still closed, because ADO only allows
        ' appending fields before Open. A column that allows DBNull is marked nullable so null
        ' values can be stored in it.
        For Each inColumn In inColumns

            outFields.Append(inColumn.ColumnName, TranslateType(inColumn.DataType), inColumn.MaxLength,
                                       IIf(inColumn.AllowDBNull, ADODB.FieldAttributeEnum.adFldIsNullable,
                                                 ADODB.FieldAttributeEnum.adFldUnspecified), Nothing)
        Next
        ' Opening with no source or connection creates an empty, editable recordset whose
        ' structure is the set of fields appended above.
        result.Open(CursorType:=ADODB.CursorTypeEnum.adOpenStatic,
                                 LockType:=ADODB.LockTypeEnum.adLockOptimistic, Options:=0)

        'this is inefficient, but sufficient for a demonstration.
        Dim inRows As DataRowCollection = inTable.Rows
        Dim inRow As DataRow
        ' Each AddNew starts a fresh record. ADO saves the pending record when the next AddNew or
        ' a later move occurs, which is why no explicit Update call appears.
        For Each inRow In inRows
            result.AddNew()
            For ix = 0 To inColumns.Count - 1
                ' Values are copied by index, which relies on the fields being appended in the
                ' same order as inColumns. DBNull values pass through unchanged.
                outFields(ix).Value = inRow(ix)
            Next
        Next

        ' CopyFromRecordset starts at the current record, which AddNew left on the last one.
        If Not result.EOF Then result.MoveFirst()
        ' For an empty table, the EOF check skips MoveFirst, and the recordset is returned open
        ' with no records.
        Return result
    End Function
End Class
