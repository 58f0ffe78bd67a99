' Fills six Excel worksheets (indexes 7 to 12 of exl) with account rows for the month and year
' chosen in NudMonth and NudYear, one sheet per branch code. A single stored-procedure command,
' GL04C_SELECT, is built once and re-run for each sheet with only @BRANCH_CODE changed. Each sheet
' goes through the same steps: find the Chr(26) marker left by the previous run, clear A3:G down
' to it, write the heading in D1, stream the rows from row 3 on, and write a new marker under
' them. Only the sheet 7 pass filters rows, skipping accounts that begin with "6".
Partial Public Class Form1
    ''' <summary>
    ''' Always returns the empty string held in res; the work is done only through the sheets.
    ''' </summary>
    Private Function ProcessGroupBS() As String
        Dim res As String
        Dim Month, Year As String
        Dim last_row As Integer
        Dim xrow As Integer
        Dim adp As SqlClient.SqlDataAdapter
        Dim sdr As SqlClient.SqlDataReader
        Dim arr_month As String()
        Dim ws As Microsoft.Office.Interop.Excel.Worksheet


        res = ""
        ' Month and Year are sent to the procedure as VarChar text, not as numbers.
        Month = NudMonth.Value.ToString
        Year = NudYear.Value.ToString

        ' Indexed by Val(Month) - 1, so NudMonth must be 1 to 12: a value of 3 gives index 2,
        ' "MARCH".
        arr_month = {"JANUARY", "FEBRUARY", "MARCH", "APRIL", "MAY", "JUNE", "JULY", "AUGUST", "SEPTEMBER", "OCTOBER", "NOVEMBER", "DECEMBER"}
        ' One command serves all six sheets; its parameters are declared here once and only their
        ' values change per pass.
        adp = New SqlClient.SqlDataAdapter
        adp.SelectCommand = SqlConnection1.CreateCommand
        adp.SelectCommand.CommandType = CommandType.StoredProcedure
        adp.SelectCommand.CommandText = "[GL04C_SELECT]"
        adp.SelectCommand.Parameters.Add("@BMONTH", SqlDbType.VarChar)
        adp.SelectCommand.Parameters.Add("@YEAR", SqlDbType.VarChar)


        adp.SelectCommand.Parameters.Add("@BRANCH_CODE", SqlDbType.VarChar)


        ws = exl.Worksheets(7)
        ws.Select()
        ws.DisplayPageBreaks = False

        adp.SelectCommand.Parameters("@BMONTH").Value = Month
        adp.SelectCommand.Parameters("@YEAR").Value = Year

        adp.SelectCommand.Parameters("@BRANCH_CODE").Value = "A"


        ' Each reader must be closed before the next ExecuteReader on the same SqlConnection1,
        ' which is why every pass ends with sdr.Close.
        sdr = adp.SelectCommand.ExecuteReader
        ' Data starts at row 3 below the heading.
        xrow = 3
        ' Find must locate a marker already on the sheet, from a previous run or the template;
        ' otherwise it returns Nothing and .Row cannot be read.
        last_row = ws.Cells.Find("" & Chr(26) & "").Row
        ' Clearing down to the old marker row removes both the old data and the old marker. With
        ' 10 accounts last time, the marker sat in row 13 and A3:G13 is cleared.
        ws.Range("A3", "G" & last_row).ClearContents()

        ' The leading apostrophe makes Excel keep the padded heading as literal text.
        ws.Range("D1").Value = "'                   AS ENDING OF " & arr_month(Val(Month) - 1) & ", " & Year

        Do While sdr.Read

            ' Only this sheet 7 pass skips accounts starting with "6"; the other five sheets write
            ' every row returned.
            If sdr("acc_no").ToString.StartsWith("6") Then

                Continue Do
            End If


            ws.Range("A" & xrow).Value = sdr("acc_no").ToString
            ws.Range("B" & xrow).Value = sdr("acc_name_eng").ToString.Trim

            ' Val turns a zero amount, and also text that does not start with a number, into 0,
            ' which leaves the cell blank. L4, L3 and L2 go to E, F and G, and columns C and D are
            ' not written per row.
            ws.Range("E" & xrow).Value = IIf(Val(sdr("L4")) = 0, "", sdr("L4"))
            ws.Range("F" & xrow).Value = IIf(Val(sdr("L3")) = 0, "", sdr("L3"))
            ws.Range("G" & xrow).Value = IIf(Val(sdr("L2")) = 0, "", sdr("L2"))
            xrow = xrow + 1
        Loop
        sdr.Close()

        ' The marker goes one row past the last account written, so the next run knows how far to
        ' clear. It must come after the loop, because xrow has only then moved past the data.
        ws.Range("A" & xrow).Value = "" & Chr(26) & ""

        ' The same pattern repeats for sheets 8 to 12, each with its own branch code. The Month
        ' and Year values are set again but have not changed.
        ws = exl.Worksheets(8)
        ws.Select()
        ws.DisplayPageBreaks = False

        adp.SelectCommand.Parameters("@BMONTH").Value = Month
        adp.SelectCommand.Parameters("@YEAR").Value = Year

        adp.SelectCommand.Parameters("@BRANCH_CODE").Value = "0"


        sdr = adp.SelectCommand.ExecuteReader
        xrow = 3
        last_row = ws.Cells.Find("" & Chr(26) & "").Row
        ' "A" & 3 builds "A3", the same start as on sheet 7.
        ws.Range("A" & 3, "G" & last_row).ClearContents()

        ws.Range("D1").Value = "'                   AS ENDING OF " & arr_month(Val(Month) - 1) & ", " & Year

        Do While sdr.Read


            ws.Range("A" & xrow).Value = sdr("acc_no").ToString
            ws.Range("B" & xrow).Value = sdr("acc_name_eng").ToString.Trim

            ws.Range("E" & xrow).Value = IIf(Val(sdr("L4")) = 0, "", sdr("L4"))
            ws.Range("F" & xrow).Value = IIf(Val(sdr("L3")) = 0, "", sdr("L3"))
            ws.Range("G" & xrow).Value = IIf(Val(sdr("L2")) = 0, "", sdr("L2"))
            xrow = xrow + 1
        Loop
        sdr.Close()

        ' As on sheet 7, this must follow the loop so the marker lands just under the last row
        ' written.
        ws.Range("A" & xrow).Value = "" & Chr(26) & ""

        ws = exl.Worksheets(9)
        ws.Select()
        ws.DisplayPageBreaks = False

        adp.SelectCommand.Parameters("@BMONTH").Value = Month
        adp.SelectCommand.Parameters("@YEAR").Value = Year

        adp.SelectCommand.Parameters("@BRANCH_CODE").Value = "1"


        sdr = adp.SelectCommand.ExecuteReader
        xrow = 3
        last_row = ws.Cells.Find("" & Chr(26) & "").Row
        ws.Range("A" & 3, "G" & last_row).ClearContents()

        ws.Range("D1").Value = "'                   AS ENDING OF " & arr_month(Val(Month) - 1) & ", " & Year

        Do While sdr.Read


            ws.Range("A" & xrow).Value = sdr("acc_no").ToString
            ws.Range("B" & xrow).Value = sdr("acc_name_eng").ToString.Trim

            ws.Range("E" & xrow).Value = IIf(Val(sdr("L4")) = 0, "", sdr("L4"))
            ws.Range("F" & xrow).Value = IIf(Val(sdr("L3")) = 0, "", sdr("L3"))
            ws.Range("G" & xrow).Value = IIf(Val(sdr("L2")) = 0, "", sdr("L2"))
            xrow = xrow + 1
        Loop
        sdr.Close()

        ws.Range("A" & xrow).Value = "" & Chr(26) & ""

        ws = exl.Worksheets(10)
        ws.Select()
        ws.DisplayPageBreaks = False

        adp.SelectCommand.Parameters("@BMONTH").Value = Month
        adp.SelectCommand.Parameters("@YEAR").Value = Year

        adp.SelectCommand.Parameters("@BRANCH_CODE").Value = "4"

        sdr = adp.SelectCommand.ExecuteReader
        xrow = 3
        last_row = ws.Cells.Find("" & Chr(26) & "").Row
        ws.Range("A" & 3, "G" & last_row).ClearContents()

        ws.Range("D1").Value = "'                   AS ENDING OF " & arr_month(Val(Month) - 1) & ", " & Year

        Do While sdr.Read


            ws.Range("A" & xrow).Value = sdr("acc_no").ToString
            ws.Range("B" & xrow).Value = sdr("acc_name_eng").ToString.Trim

            ws.Range("E" & xrow).Value = IIf(Val(sdr("L4")) = 0, "", sdr("L4"))
            ws.Range("F" & xrow).Value = IIf(Val(sdr("L3")) = 0, "", sdr("L3"))
            ws.Range("G" & xrow).Value = IIf(Val(sdr("L2")) = 0, "", sdr("L2"))
            xrow = xrow + 1
        Loop
        sdr.Close()

        ws.Range("A" & xrow).Value = "" & Chr(26) & ""

        ws = exl.Worksheets(11)
        ws.Select()
        ws.DisplayPageBreaks = False

        adp.SelectCommand.Parameters("@BMONTH").Value = Month
        adp.SelectCommand.Parameters("@YEAR").Value = Year

        adp.SelectCommand.Parameters("@BRANCH_CODE").Value = "2"

        sdr = adp.SelectCommand.ExecuteReader
        xrow = 3
        last_row = ws.Cells.Find("" & Chr(26) & "").Row
        ws.Range("A" & 3, "G" & last_row).ClearContents()

        ws.Range("D1").Value = "'                   AS ENDING OF " & arr_month(Val(Month) - 1) & ", " & Year

        Do While sdr.Read

            ws.Range("A" & xrow).Value = sdr("acc_no").ToString
            ws.Range("B" & xrow).Value = sdr("acc_name_eng").ToString.Trim

            ws.Range("E" & xrow).Value = IIf(Val(sdr("L4")) = 0, "", sdr("L4"))
            ws.Range("F" & xrow).Value = IIf(Val(sdr("L3")) = 0, "", sdr("L3"))
            ws.Range("G" & xrow).Value = IIf(Val(sdr("L2")) = 0, "", sdr("L2"))
            xrow = xrow + 1
        Loop
        sdr.Close()

        ws.Range("A" & xrow).Value = "" & Chr(26) & ""

        ws = exl.Worksheets(12)
        ws.Select()
        ws.DisplayPageBreaks = False

        adp.SelectCommand.Parameters("@BMONTH").Value = Month
        adp.SelectCommand.Parameters("@YEAR").Value = Year

        adp.SelectCommand.Parameters("@BRANCH_CODE").Value = "5"

        sdr = adp.SelectCommand.ExecuteReader
        xrow = 3
        last_row = ws.Cells.Find("" & Chr(26) & "").Row
        ws.Range("A" & 3, "G" & last_row).ClearContents()

        ws.Range("D1").Value = "'                   AS ENDING OF " & arr_month(Val(Month) - 1) & ", " & Year

        Do While sdr.Read


            ws.Range("A" & xrow).Value = sdr("acc_no").ToString
            ws.Range("B" & xrow).Value = sdr("acc_name_eng").ToString.Trim

            ws.Range("E" & xrow).Value = IIf(Val(sdr("L4")) = 0, "", sdr("L4"))
            ws.Range("F" & xrow).Value = IIf(Val(sdr("L3")) = 0, "", sdr("L3"))
            ws.Range("G" & xrow).Value = IIf(Val(sdr("L2")) = 0, "", sdr("L2"))
            xrow = xrow + 1
        Loop
        sdr.Close()

        ws.Range("A" & xrow).Value = "" & Chr(26) & ""

        ' res is never assigned after its initialisation, so callers get "".
        Return res
    End Function

End Class
