Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Function ProcessGroupBS() As String
        Dim res As String
        Dim Month, Year As String
        Dim last_row As Integer
        Dim xcol As Integer
        Dim cmd As SqlClient.SqlDataAdapter
        Dim sdr As SqlClient.SqlDataReader
        Dim arr_group As String()
        Dim ws As Microsoft.Office.Interop.Excel.Worksheet


        res = ""
        Month = NudMonth.Value.ToString
        Year = NudYear.Value.ToString

        arr_group = {"JANUARY", "FEBRUARY", "MARCH", "APRIL", "MAY", "JUNE", "JULY", "AUGUST", "SEPTEMBER", "OCTOBER", "NOVEMBER", "DECEMBER"}
        cmd = New SqlClient.SqlDataAdapter
        ' The command is built once and reused for every sheet. Only the branch code changes
        ' between sheets.
        cmd.SelectCommand = SqlConnection1.CreateCommand
        cmd.SelectCommand.CommandType = CommandType.StoredProcedure
        cmd.SelectCommand.CommandText = "[GL04C_SELECT]"
        cmd.SelectCommand.Parameters.Add("@BMONTH", SqlDbType.VarChar)
        cmd.SelectCommand.Parameters.Add("@YEAR", SqlDbType.VarChar)


        cmd.SelectCommand.Parameters.Add("@BRANCH_CODE", SqlDbType.VarChar)


        ws = exl.Worksheets(7)
        ws.Select()
        ws.DisplayPageBreaks = False

        cmd.SelectCommand.Parameters("@BMONTH").Value = Month
        cmd.SelectCommand.Parameters("@YEAR").Value = Year

        cmd.SelectCommand.Parameters("@BRANCH_CODE").Value = "A"


        ' ExecuteReader needs SqlConnection1 to be open already. Each reader is closed before the
        ' next ExecuteReader on the same connection.
        sdr = cmd.SelectCommand.ExecuteReader
        ' xcol counts rows, and data starts at row 3 below the heading.
        xcol = 3
        ' The Chr(26) cell marks where the previous run's data ended. Find returns Nothing when no
        ' marker exists, so reading Row then fails and the sheet needs a marker before the first
        ' run.
        last_row = ws.Cells.Find("" & Chr(26) & "").Row
        ' Only rows 3 through the marker row are cleared, so the heading rows and anything below
        ' the old marker stay untouched.
        ws.Range("A3", "G" & last_row).ClearContents()

        ' Month names are indexed from zero, so month 1 gives "JANUARY". A month outside 1 to 12
        ' raises an index error. The leading apostrophe makes Excel store the heading as text.
        ws.Range("D1").Value = "'                   AS ENDING OF " & arr_group(Val(Month) - 1) & ", " & Year

        Do While sdr.Read

            ' Accounts starting with "6" are left out on this sheet only. Every other sheet writes
            ' all rows.
            If sdr("acc_no").ToString.StartsWith("6") Then

                Continue Do
            End If


            ws.Range("A" & xcol).Value = sdr("acc_no").ToString
            ws.Range("B" & xcol).Value = sdr("acc_name_eng").ToString.Trim

            ' A level amount whose Val is zero is written as a blank cell. For example, "0.00"
            ' gives "" and "1250.50" is written as read.
            ws.Range("E" & xcol).Value = IIf(Val(sdr("L4")) = 0, "", sdr("L4"))
            ws.Range("F" & xcol).Value = IIf(Val(sdr("L3")) = 0, "", sdr("L3"))
            ws.Range("G" & xcol).Value = IIf(Val(sdr("L2")) = 0, "", sdr("L2"))
            xcol = xcol + 1
        Loop
        sdr.Close()

        ' The marker goes one row past the last account written, so the next run knows how far to
        ' clear. It must come after the loop, because xcol has only then moved past the data.
        ws.Range("A" & xcol).Value = "" & Chr(26) & ""

        ' Sheets 7 to 12 take branch codes "A", "0", "1", "4", "2" and "5" in that order. Each
        ' sheet repeats the same clear, heading, fill and marker steps.
        ws = exl.Worksheets(8)
        ws.Select()
        ws.DisplayPageBreaks = False

        cmd.SelectCommand.Parameters("@BMONTH").Value = Month
        cmd.SelectCommand.Parameters("@YEAR").Value = Year

        cmd.SelectCommand.Parameters("@BRANCH_CODE").Value = "0"


        sdr = cmd.SelectCommand.ExecuteReader
        xcol = 3
        last_row = ws.Cells.Find("" & Chr(26) & "").Row
        ws.Range("A" & 3, "G" & last_row).ClearContents()

        ws.Range("D1").Value = "'                   AS ENDING OF " & arr_group(Val(Month) - 1) & ", " & Year

        Do While sdr.Read


            ws.Range("A" & xcol).Value = sdr("acc_no").ToString
            ws.Range("B" & xcol).Value = sdr("acc_name_eng").ToString.Trim

            ws.Range("E" & xcol).Value = IIf(Val(sdr("L4")) = 0, "", sdr("L4"))
            ws.Range("F" & xcol).Value = IIf(Val(sdr("L3")) = 0, "", sdr("L3"))
            ws.Range("G" & xcol).Value = IIf(Val(sdr("L2")) = 0, "", sdr("L2"))
            xcol = xcol + 1
        Loop
        sdr.Close()

        ws.Range("A" & xcol).Value = "" & Chr(26) & ""

        ws = exl.Worksheets(9)
        ws.Select()
        ws.DisplayPageBreaks = False

        cmd.SelectCommand.Parameters("@BMONTH").Value = Month
        cmd.SelectCommand.Parameters("@YEAR").Value = Year

        cmd.SelectCommand.Parameters("@BRANCH_CODE").Value = "1"


        sdr = cmd.SelectCommand.ExecuteReader
        xcol = 3
        last_row = ws.Cells.Find("" & Chr(26) & "").Row
        ws.Range("A" & 3, "G" & last_row).ClearContents()

        ws.Range("D1").Value = "'                   AS ENDING OF " & arr_group(Val(Month) - 1) & ", " & Year

        Do While sdr.Read


            ws.Range("A" & xcol).Value = sdr("acc_no").ToString
            ws.Range("B" & xcol).Value = sdr("acc_name_eng").ToString.Trim

            ws.Range("E" & xcol).Value = IIf(Val(sdr("L4")) = 0, "", sdr("L4"))
            ws.Range("F" & xcol).Value = IIf(Val(sdr("L3")) = 0, "", sdr("L3"))
            ws.Range("G" & xcol).Value = IIf(Val(sdr("L2")) = 0, "", sdr("L2"))
            xcol = xcol + 1
        Loop
        sdr.Close()

        ws.Range("A" & xcol).Value = "" & Chr(26) & ""

        ws = exl.Worksheets(10)
        ws.Select()
        ws.DisplayPageBreaks = False

        cmd.SelectCommand.Parameters("@BMONTH").Value = Month
        cmd.SelectCommand.Parameters("@YEAR").Value = Year

        cmd.SelectCommand.Parameters("@BRANCH_CODE").Value = "4"

        sdr = cmd.SelectCommand.ExecuteReader
        xcol = 3
        last_row = ws.Cells.Find("" & Chr(26) & "").Row
        ws.Range("A" & 3, "G" & last_row).ClearContents()

        ws.Range("D1").Value = "'                   AS ENDING OF " & arr_group(Val(Month) - 1) & ", " & Year

        Do While sdr.Read


            ws.Range("A" & xcol).Value = sdr("acc_no").ToString
            ws.Range("B" & xcol).Value = sdr("acc_name_eng").ToString.Trim

            ws.Range("E" & xcol).Value = IIf(Val(sdr("L4")) = 0, "", sdr("L4"))
            ws.Range("F" & xcol).Value = IIf(Val(sdr("L3")) = 0, "", sdr("L3"))
            ws.Range("G" & xcol).Value = IIf(Val(sdr("L2")) = 0, "", sdr("L2"))
            xcol = xcol + 1
        Loop
        sdr.Close()

        ws.Range("A" & xcol).Value = "" & Chr(26) & ""

        ws = exl.Worksheets(11)
        ws.Select()
        ws.DisplayPageBreaks = False

        cmd.SelectCommand.Parameters("@BMONTH").Value = Month
        cmd.SelectCommand.Parameters("@YEAR").Value = Year

        cmd.SelectCommand.Parameters("@BRANCH_CODE").Value = "2"

        sdr = cmd.SelectCommand.ExecuteReader
        xcol = 3
        last_row = ws.Cells.Find("" & Chr(26) & "").Row
        ws.Range("A" & 3, "G" & last_row).ClearContents()

        ws.Range("D1").Value = "'                   AS ENDING OF " & arr_group(Val(Month) - 1) & ", " & Year

        Do While sdr.Read

            ws.Range("A" & xcol).Value = sdr("acc_no").ToString
            ws.Range("B" & xcol).Value = sdr("acc_name_eng").ToString.Trim

            ws.Range("E" & xcol).Value = IIf(Val(sdr("L4")) = 0, "", sdr("L4"))
            ws.Range("F" & xcol).Value = IIf(Val(sdr("L3")) = 0, "", sdr("L3"))
            ws.Range("G" & xcol).Value = IIf(Val(sdr("L2")) = 0, "", sdr("L2"))
            xcol = xcol + 1
        Loop
        sdr.Close()

        ws.Range("A" & xcol).Value = "" & Chr(26) & ""

        ws = exl.Worksheets(12)
        ws.Select()
        ws.DisplayPageBreaks = False

        cmd.SelectCommand.Parameters("@BMONTH").Value = Month
        cmd.SelectCommand.Parameters("@YEAR").Value = Year

        cmd.SelectCommand.Parameters("@BRANCH_CODE").Value = "5"

        sdr = cmd.SelectCommand.ExecuteReader
        xcol = 3
        last_row = ws.Cells.Find("" & Chr(26) & "").Row
        ws.Range("A" & 3, "G" & last_row).ClearContents()

        ws.Range("D1").Value = "'                   AS ENDING OF " & arr_group(Val(Month) - 1) & ", " & Year

        Do While sdr.Read


            ws.Range("A" & xcol).Value = sdr("acc_no").ToString
            ws.Range("B" & xcol).Value = sdr("acc_name_eng").ToString.Trim

            ws.Range("E" & xcol).Value = IIf(Val(sdr("L4")) = 0, "", sdr("L4"))
            ws.Range("F" & xcol).Value = IIf(Val(sdr("L3")) = 0, "", sdr("L3"))
            ws.Range("G" & xcol).Value = IIf(Val(sdr("L2")) = 0, "", sdr("L2"))
            xcol = xcol + 1
        Loop
        sdr.Close()

        ws.Range("A" & xcol).Value = "" & Chr(26) & ""

        Return res
    End Function

End Class
