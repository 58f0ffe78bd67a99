' Fills worksheets 13 to 18 of the open workbook exl with rows from the stored procedure
' GL04A_SELECT: sheet 13 gets branch code "A", and the other five get branch codes "0", "1", "4",
' "2" and "5". One data adapter and the shared DataTable1 are reused by every block. Each block
' sets the parameters, clears the old data block up to the Chr(26) marker row, writes the heading,
' fills the table and pastes it at A3. It then writes a new marker under the pasted rows, which
' the next run uses to find the area to clear.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Form1
    Private Function ProcessGroupTB() As String
        Dim MONTH, YEAR As String
        Dim DA As SqlClient.SqlDataAdapter
        Dim RC As Integer
        Dim RES As String = ""
        Dim ADOR As ADODB.Recordset
        Dim WS As Excel.Worksheet


        ' The up-down values are sent as strings. @BMONTH and @EMONTH always receive the same
        ' month, so each sheet is queried for a single month.
        MONTH = NudMonth.Value.ToString
        YEAR = NudYear.Value.ToString


        Dim MTHARR() As String = New String() {"JANUARY", "FEBRUARY", "MARCH", "APRIL", "MAY", "JUNE", "JULY", "AUGUST", "SEPTEMBER", "OCTOBER", "NOVEMBER", "DECEMBER"}


        DA = New Data.SqlClient.SqlDataAdapter

        ' The command is built once on SqlConnection1. Between sheets only @BRANCH_CODE changes;
        ' @TYPE stays "FS" throughout.
        DA.SelectCommand = SqlConnection1.CreateCommand
        DA.SelectCommand.CommandType = CommandType.StoredProcedure
        DA.SelectCommand.CommandText = "[GL04A_SELECT]"

        DA.SelectCommand.Parameters.Add("@BMONTH", SqlDbType.VarChar)
        DA.SelectCommand.Parameters.Add("@EMONTH", SqlDbType.VarChar)
        DA.SelectCommand.Parameters.Add("@YEAR", SqlDbType.VarChar)
        DA.SelectCommand.Parameters.Add("@BRANCH_CODE", SqlDbType.VarChar)
        DA.SelectCommand.Parameters.AddWithValue("@TYPE", "FS")

#Region "ALL BRANCHES"
        ' Worksheet indexes are 1-based, so exl must hold at least 18 sheets in the expected
        ' order.
        WS = exl.Worksheets(13)
        WS.Select()
        WS.DisplayPageBreaks = False

        DA.SelectCommand.Parameters.Item("@BMONTH").Value = MONTH
        DA.SelectCommand.Parameters.Item("@EMONTH").Value = MONTH
        DA.SelectCommand.Parameters.Item("@YEAR").Value = YEAR
        DA.SelectCommand.Parameters.Item("@BRANCH_CODE").Value = "A"
        ' Find returns the first cell holding the Chr(26) marker written by the previous run. The
        ' sheet must already contain that marker, because the call reads .Row directly from the
        ' result. For example, after a previous run of 50 rows the marker sits in row 53.
        RC = WS.Cells.Find(CStr(Chr(26)), , , , , XlSearchDirection.xlNext).Row
        ' Rows 1 and 2 are kept for headings. The clear runs through the marker row, so the old
        ' marker is removed as well and only the new one remains.
        WS.Range("A" & 3, "I" & RC).ClearContents()

        ' Val(MONTH) - 1 picks from the zero-based array, so month 1 gives "JANUARY". The month
        ' must be 1 to 12. The leading apostrophe makes Excel store the heading as text.
        WS.Range("D1").Value = "'                   AS ENDING OF " & MTHARR(Val(MONTH) - 1) & ", " & YEAR

        ' DataTable1 is shared across all sheets. Without Clear, Fill would append this branch's
        ' rows to the previous sheet's rows.
        DataTable1.Clear()
        DA.Fill(DataTable1)

        ' Fill adds back any columns from the result that are missing in the table. That is why
        ' ACC_NAME_THA has to be removed again in every block before the table is converted.
        DataTable1.Columns.Remove(DataTable1.Columns("ACC_NAME_THA"))


        ADOR = ConvertToRecordset(DataTable1)
        ' CopyFromRecordset writes values only, with no header row, starting at A3. The column
        ' order is the order of the columns left in DataTable1.
        WS.Range("A3").CopyFromRecordset(ADOR)

        ' The marker goes on the first row after the data. For example, 40 rows fill rows 3 to 42,
        ' so the marker is written to A43.
        WS.Range("A" & DataTable1.Rows.Count + 3).Value = CStr(Chr(26))
#End Region
#Region "Branch 0"
        ' The steps are the same as in the block above; only the target sheet and the branch code
        ' change.
        WS = exl.Worksheets(14)
        WS.Select()
        WS.DisplayPageBreaks = False

        DA.SelectCommand.Parameters.Item("@BMONTH").Value = MONTH
        DA.SelectCommand.Parameters.Item("@EMONTH").Value = MONTH
        DA.SelectCommand.Parameters.Item("@YEAR").Value = YEAR
        DA.SelectCommand.Parameters.Item("@BRANCH_CODE").Value = "0"

        RC = WS.Cells.Find(CStr(Chr(26)), , , , , XlSearchDirection.xlNext).Row
        WS.Range("A" & 3, "I" & RC).ClearContents()

        WS.Range("D1").Value = "'                   AS ENDING OF " & MTHARR(Val(MONTH) - 1) & ", " & YEAR

        DataTable1.Clear()
        DA.Fill(DataTable1)

        DataTable1.Columns.Remove(DataTable1.Columns("ACC_NAME_THA"))


        ADOR = ConvertToRecordset(DataTable1)
        WS.Range("A3").CopyFromRecordset(ADOR)

        WS.Range("A" & DataTable1.Rows.Count + 3).Value = CStr(Chr(26))
#End Region
#Region "Branch 1"
        WS = exl.Worksheets(15)
        WS.Select()
        WS.DisplayPageBreaks = False

        DA.SelectCommand.Parameters.Item("@BMONTH").Value = MONTH
        DA.SelectCommand.Parameters.Item("@EMONTH").Value = MONTH
        DA.SelectCommand.Parameters.Item("@YEAR").Value = YEAR
        DA.SelectCommand.Parameters.Item("@BRANCH_CODE").Value = "1"

        RC = WS.Cells.Find(CStr(Chr(26)), , , , , XlSearchDirection.xlNext).Row
        WS.Range("A" & 3, "I" & RC).ClearContents()

        WS.Range("D1").Value = "'                   AS ENDING OF " & MTHARR(Val(MONTH) - 1) & ", " & YEAR

        DataTable1.Clear()
        DA.Fill(DataTable1)

        DataTable1.Columns.Remove(DataTable1.Columns("ACC_NAME_THA"))


        ADOR = ConvertToRecordset(DataTable1)
        WS.Range("A3").CopyFromRecordset(ADOR)

        WS.Range("A" & DataTable1.Rows.Count + 3).Value = CStr(Chr(26))
#End Region
#Region "Branch 4"
        ' Sheet 16 receives branch "4" and sheet 17 receives branch "2", so sheet order does not
        ' follow code order.
        WS = exl.Worksheets(16)
        WS.Select()
        WS.DisplayPageBreaks = False

        DA.SelectCommand.Parameters.Item("@BMONTH").Value = MONTH
        DA.SelectCommand.Parameters.Item("@EMONTH").Value = MONTH
        DA.SelectCommand.Parameters.Item("@YEAR").Value = YEAR
        DA.SelectCommand.Parameters.Item("@BRANCH_CODE").Value = "4"

        RC = WS.Cells.Find(CStr(Chr(26)), , , , , XlSearchDirection.xlNext).Row
        WS.Range("A" & 3, "I" & RC).ClearContents()

        WS.Range("D1").Value = "'                   AS ENDING OF " & MTHARR(Val(MONTH) - 1) & ", " & YEAR

        DataTable1.Clear()
        DA.Fill(DataTable1)

        DataTable1.Columns.Remove(DataTable1.Columns("ACC_NAME_THA"))


        ADOR = ConvertToRecordset(DataTable1)
        WS.Range("A3").CopyFromRecordset(ADOR)

        WS.Range("A" & DataTable1.Rows.Count + 3).Value = CStr(Chr(26))
#End Region
#Region "Branch 2"
        WS = exl.Worksheets(17)
        WS.Select()
        WS.DisplayPageBreaks = False

        DA.SelectCommand.Parameters.Item("@BMONTH").Value = MONTH
        DA.SelectCommand.Parameters.Item("@EMONTH").Value = MONTH
        DA.SelectCommand.Parameters.Item("@YEAR").Value = YEAR
        DA.SelectCommand.Parameters.Item("@BRANCH_CODE").Value = "2"

        RC = WS.Cells.Find(CStr(Chr(26)), , , , , XlSearchDirection.xlNext).Row
        WS.Range("A" & 3, "I" & RC).ClearContents()

        WS.Range("D1").Value = "'                   AS ENDING OF " & MTHARR(Val(MONTH) - 1) & ", " & YEAR

        DataTable1.Clear()
        DA.Fill(DataTable1)

        DataTable1.Columns.Remove(DataTable1.Columns("ACC_NAME_THA"))


        ADOR = ConvertToRecordset(DataTable1)
        WS.Range("A3").CopyFromRecordset(ADOR)

        WS.Range("A" & DataTable1.Rows.Count + 3).Value = CStr(Chr(26))
#End Region
#Region "Branch 5"
        WS = exl.Worksheets(18)
        WS.Select()
        WS.DisplayPageBreaks = False

        DA.SelectCommand.Parameters.Item("@BMONTH").Value = MONTH
        DA.SelectCommand.Parameters.Item("@EMONTH").Value = MONTH
        DA.SelectCommand.Parameters.Item("@YEAR").Value = YEAR
        DA.SelectCommand.Parameters.Item("@BRANCH_CODE").Value = "5"

        RC = WS.Cells.Find(CStr(Chr(26)), , , , , XlSearchDirection.xlNext).Row
        WS.Range("A" & 3, "I" & RC).ClearContents()

        WS.Range("D1").Value = "'                   AS ENDING OF " & MTHARR(Val(MONTH) - 1) & ", " & YEAR

        DataTable1.Clear()
        DA.Fill(DataTable1)

        DataTable1.Columns.Remove(DataTable1.Columns("ACC_NAME_THA"))


        ADOR = ConvertToRecordset(DataTable1)
        WS.Range("A3").CopyFromRecordset(ADOR)

        WS.Range("A" & DataTable1.Rows.Count + 3).Value = CStr(Chr(26))
#End Region
        ' RES is never assigned, so the function always returns an empty string.
        Return RES
    End Function
End Class
