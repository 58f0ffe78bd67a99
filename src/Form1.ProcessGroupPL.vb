' Fills six worksheets of the open workbook `exl` with account rows from the `GL04B_SELECT` stored
' procedure. The rows are for the month and year set in `NudMonth` and `NudYear`, and there is one
' procedure call per branch code. Each sheet goes through the same steps: find the `Chr(26)` end
' marker left by the previous run, clear A3 down to that marker's row, write the heading in D1,
' write the returned rows, then put a new marker below them. One command object is reused for all
' six calls, so each reader is closed before the next `ExecuteReader`. `SqlConnection1` must
' already be open and the workbook must have at least six sheets.
Imports System.Data.SqlClient
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Form1

#Region "PROCESS"

    Private Function ProcessGroupPL() As String
        ' The return value is set only here, so a call that completes always returns an empty
        ' string.
        ProcessGroupPL = ""
        Dim dr As SqlDataReader
        Dim Last_Row As Integer
        Dim I As Integer
        Dim BMonth As String
        Dim BYear As String

        ' `NumericUpDown.Value` is a Decimal, so a month of 3 becomes "3"; the same string is sent
        ' as `@BMONTH` and run through `Val` to pick the heading's month name.
        BMonth = NudMonth.Value.ToString
        BYear = NudYear.Value.ToString
        ' Zero-based array, so month 3 maps to index 2, "MARCH"; a month outside 1 to 12 would
        ' index out of range in the heading line.
        Dim MonthArray(11) As String
        MonthArray(0) = "JANUARY"
        MonthArray(1) = "FEBRUARY"
        MonthArray(2) = "MARCH"
        MonthArray(3) = "APRIL"
        MonthArray(4) = "MAY"
        MonthArray(5) = "JUNE"
        MonthArray(6) = "JULY"
        MonthArray(7) = "AUGUST"
        MonthArray(8) = "SEPTEMBER"
        MonthArray(9) = "OCTOBER"
        MonthArray(10) = "NOVEMBER"
        MonthArray(11) = "DECEMBER"

        Dim adp As New SqlDataAdapter

        ' Only `@BRANCH_CODE` changes between the six calls; month and year are reassigned each
        ' time with the same values.
        adp.SelectCommand = SqlConnection1.CreateCommand
        adp.SelectCommand.CommandType = CommandType.StoredProcedure
        adp.SelectCommand.CommandText = "[GL04B_SELECT]"
        adp.SelectCommand.Parameters.Add("@BMONTH", SqlDbType.VarChar)
        adp.SelectCommand.Parameters.Add("@YEAR", SqlDbType.VarChar)
        adp.SelectCommand.Parameters.Add("@BRANCH_CODE", SqlDbType.VarChar)

        Dim wst1 As Excel.Worksheet
        wst1 = exl.Worksheets.Item(1)
        wst1.Select(Type.Missing)

        adp.SelectCommand.Parameters("@BMONTH").Value = BMonth
        adp.SelectCommand.Parameters("@YEAR").Value = BYear
        ' Branch codes go to sheets in this order: sheet 1 "A", sheet 2 "0", sheet 3 "1", sheet 4
        ' "4", sheet 5 "2", sheet 6 "5".
        adp.SelectCommand.Parameters("@BRANCH_CODE").Value = "A"

        ' Without MARS a connection allows only one open reader, which is why each reader is
        ' closed before the next call.
        dr = adp.SelectCommand.ExecuteReader()

        I = 3
        ' Uses the `Chr(26)` marker written by the previous run to find where old data ends. The
        ' sheet must already hold that marker, because if `Find` returns Nothing, reading `.Row`
        ' raises an exception.
        Last_Row = wst1.Cells.Find(CStr(Chr(26)), Type.Missing, Type.Missing, Type.Missing, Type.Missing, Excel.XlSearchDirection.xlNext, Type.Missing, Type.Missing, Type.Missing).Row

        ' If the marker sits in row 40, this clears A3:G40, removing both the old rows and the old
        ' marker while leaving the header rows 1 and 2.
        wst1.Range("A" & 3, "G" & Last_Row).ClearContents()
        ' The leading apostrophe makes Excel keep the padded text as a literal string; month 3
        ' yields "AS ENDING OF MARCH, " followed by the year.
        wst1.Range("D1").Value = "'                   AS ENDING OF " & MonthArray(Val(BMonth) - 1) & ", " & BYear
        While dr.Read = True
            ' Accounts whose number starts with "6" are skipped without advancing `I`, so the
            ' written rows stay contiguous.
            If dr.Item("acc_no").ToString.StartsWith("6") Then
            Else
                wst1.Range("A" & I).Value = dr.Item("acc_no").ToString
                wst1.Range("B" & I).Value = dr.Item("acc_name_eng").ToString.Trim
                ' `Val` of a zero amount leaves the cell blank, and any other amount is written
                ' unchanged. For example, 0.00 gives an empty cell, while 1250.5 stays 1250.5.
                ' Columns C and D of data rows are cleared but never written.
                wst1.Range("E" & I).Value = IIf(Val(dr.Item("L4")) = 0, "", dr.Item("L4"))
                wst1.Range("F" & I).Value = IIf(Val(dr.Item("L3")) = 0, "", dr.Item("L3"))
                wst1.Range("G" & I).Value = IIf(Val(dr.Item("L2")) = 0, "", dr.Item("L2"))
                ' `I` always points to the next free row, so after the loop it is the row just
                ' below the last account written.
                I += 1
            End If
        End While
        dr.Close()
        ' The new end marker for the next run; if no rows were written it lands in A3.
        wst1.Range("A" & I).Value = CStr(Chr(26))

        wst1 = exl.Worksheets.Item(2)
        wst1.Select(Type.Missing)

        adp.SelectCommand.Parameters("@BMONTH").Value = BMonth
        adp.SelectCommand.Parameters("@YEAR").Value = BYear
        ' Sheet 2 repeats the sheet 1 steps with branch code "0".
        adp.SelectCommand.Parameters("@BRANCH_CODE").Value = "0"

        dr = adp.SelectCommand.ExecuteReader()

        I = 3
        Last_Row = wst1.Cells.Find(CStr(Chr(26)), Type.Missing, Type.Missing, Type.Missing, Type.Missing, Excel.XlSearchDirection.xlNext, Type.Missing, Type.Missing, Type.Missing).Row

        wst1.Range("A" & 3, "G" & Last_Row).ClearContents()
        wst1.Range("D1").Value = "'                   AS ENDING OF " & MonthArray(Val(BMonth) - 1) & ", " & BYear
        While dr.Read = True
            If dr.Item("acc_no").ToString.StartsWith("6") Then
            Else
                wst1.Range("A" & I).Value = dr.Item("acc_no").ToString
                wst1.Range("B" & I).Value = dr.Item("acc_name_eng").ToString.Trim
                wst1.Range("E" & I).Value = IIf(Val(dr.Item("L4")) = 0, "", dr.Item("L4"))
                wst1.Range("F" & I).Value = IIf(Val(dr.Item("L3")) = 0, "", dr.Item("L3"))
                wst1.Range("G" & I).Value = IIf(Val(dr.Item("L2")) = 0, "", dr.Item("L2"))
                I += 1
            End If
        End While
        dr.Close()
        ' A marker must be written on every sheet, otherwise the `Find` for that sheet on the next
        ' run has nothing to locate.
        wst1.Range("A" & I).Value = CStr(Chr(26))

        wst1 = exl.Worksheets.Item(3)
        wst1.Select(Type.Missing)

        adp.SelectCommand.Parameters("@BMONTH").Value = BMonth
        adp.SelectCommand.Parameters("@YEAR").Value = BYear
        ' Sheet 3 uses branch code "1", with the same clearing, heading and filtering.
        adp.SelectCommand.Parameters("@BRANCH_CODE").Value = "1"

        dr = adp.SelectCommand.ExecuteReader()

        I = 3
        Last_Row = wst1.Cells.Find(CStr(Chr(26)), Type.Missing, Type.Missing, Type.Missing, Type.Missing, Excel.XlSearchDirection.xlNext, Type.Missing, Type.Missing, Type.Missing).Row

        wst1.Range("A" & 3, "G" & Last_Row).ClearContents()
        wst1.Range("D1").Value = "'                   AS ENDING OF " & MonthArray(Val(BMonth) - 1) & ", " & BYear
        While dr.Read = True
            If dr.Item("acc_no").ToString.StartsWith("6") Then
            Else
                wst1.Range("A" & I).Value = dr.Item("acc_no").ToString
                wst1.Range("B" & I).Value = dr.Item("acc_name_eng").ToString.Trim
                wst1.Range("E" & I).Value = IIf(Val(dr.Item("L4")) = 0, "", dr.Item("L4"))
                wst1.Range("F" & I).Value = IIf(Val(dr.Item("L3")) = 0, "", dr.Item("L3"))
                wst1.Range("G" & I).Value = IIf(Val(dr.Item("L2")) = 0, "", dr.Item("L2"))
                I += 1
            End If
        End While
        dr.Close()
        wst1.Range("A" & I).Value = CStr(Chr(26))

        wst1 = exl.Worksheets.Item(4)
        wst1.Select(Type.Missing)

        adp.SelectCommand.Parameters("@BMONTH").Value = BMonth
        adp.SelectCommand.Parameters("@YEAR").Value = BYear
        ' Sheet 4 uses branch code "4", so sheet order does not follow the numeric order of the
        ' codes.
        adp.SelectCommand.Parameters("@BRANCH_CODE").Value = "4"

        dr = adp.SelectCommand.ExecuteReader()

        I = 3
        Last_Row = wst1.Cells.Find(CStr(Chr(26)), Type.Missing, Type.Missing, Type.Missing, Type.Missing, Excel.XlSearchDirection.xlNext, Type.Missing, Type.Missing, Type.Missing).Row

        wst1.Range("A" & 3, "G" & Last_Row).ClearContents()
        wst1.Range("D1").Value = "'                   AS ENDING OF " & MonthArray(Val(BMonth) - 1) & ", " & BYear
        While dr.Read = True
            If dr.Item("acc_no").ToString.StartsWith("6") Then
            Else
                wst1.Range("A" & I).Value = dr.Item("acc_no").ToString
                wst1.Range("B" & I).Value = dr.Item("acc_name_eng").ToString.Trim
                wst1.Range("E" & I).Value = IIf(Val(dr.Item("L4")) = 0, "", dr.Item("L4"))
                wst1.Range("F" & I).Value = IIf(Val(dr.Item("L3")) = 0, "", dr.Item("L3"))
                wst1.Range("G" & I).Value = IIf(Val(dr.Item("L2")) = 0, "", dr.Item("L2"))
                I += 1
            End If
        End While
        dr.Close()
        wst1.Range("A" & I).Value = CStr(Chr(26))

        wst1 = exl.Worksheets.Item(5)
        wst1.Select(Type.Missing)

        adp.SelectCommand.Parameters("@BMONTH").Value = BMonth
        adp.SelectCommand.Parameters("@YEAR").Value = BYear
        ' Sheet 5 uses branch code "2".
        adp.SelectCommand.Parameters("@BRANCH_CODE").Value = "2"

        dr = adp.SelectCommand.ExecuteReader()

        I = 3
        Last_Row = wst1.Cells.Find(CStr(Chr(26)), Type.Missing, Type.Missing, Type.Missing, Type.Missing, Excel.XlSearchDirection.xlNext, Type.Missing, Type.Missing, Type.Missing).Row

        wst1.Range("A" & 3, "G" & Last_Row).ClearContents()
        wst1.Range("D1").Value = "'                   AS ENDING OF " & MonthArray(Val(BMonth) - 1) & ", " & BYear
        While dr.Read = True
            If dr.Item("acc_no").ToString.StartsWith("6") Then
            Else
                wst1.Range("A" & I).Value = dr.Item("acc_no").ToString
                wst1.Range("B" & I).Value = dr.Item("acc_name_eng").ToString.Trim
                wst1.Range("E" & I).Value = IIf(Val(dr.Item("L4")) = 0, "", dr.Item("L4"))
                wst1.Range("F" & I).Value = IIf(Val(dr.Item("L3")) = 0, "", dr.Item("L3"))
                wst1.Range("G" & I).Value = IIf(Val(dr.Item("L2")) = 0, "", dr.Item("L2"))
                I += 1
            End If
        End While
        dr.Close()
        wst1.Range("A" & I).Value = CStr(Chr(26))

        wst1 = exl.Worksheets.Item(6)
        wst1.Select(Type.Missing)

        adp.SelectCommand.Parameters("@BMONTH").Value = BMonth
        adp.SelectCommand.Parameters("@YEAR").Value = BYear
        ' Sheet 6 uses branch code "5", the last of the six calls.
        adp.SelectCommand.Parameters("@BRANCH_CODE").Value = "5"

        dr = adp.SelectCommand.ExecuteReader()

        I = 3
        Last_Row = wst1.Cells.Find(CStr(Chr(26)), Type.Missing, Type.Missing, Type.Missing, Type.Missing, Excel.XlSearchDirection.xlNext, Type.Missing, Type.Missing, Type.Missing).Row

        wst1.Range("A" & 3, "G" & Last_Row).ClearContents()
        wst1.Range("D1").Value = "'                   AS ENDING OF " & MonthArray(Val(BMonth) - 1) & ", " & BYear
        While dr.Read = True
            If dr.Item("acc_no").ToString.StartsWith("6") Then
            Else
                wst1.Range("A" & I).Value = dr.Item("acc_no").ToString
                wst1.Range("B" & I).Value = dr.Item("acc_name_eng").ToString.Trim
                wst1.Range("E" & I).Value = IIf(Val(dr.Item("L4")) = 0, "", dr.Item("L4"))
                wst1.Range("F" & I).Value = IIf(Val(dr.Item("L3")) = 0, "", dr.Item("L3"))
                wst1.Range("G" & I).Value = IIf(Val(dr.Item("L2")) = 0, "", dr.Item("L2"))
                I += 1
            End If
        End While
        ' Closing this last reader leaves the connection free for other commands after the
        ' function returns.
        dr.Close()
        wst1.Range("A" & I).Value = CStr(Chr(26))

    End Function

#End Region
End Class
