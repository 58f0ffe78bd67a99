Imports xls = Microsoft.Office.Interop.Excel

Partial Public Class Form1
    ''' <summary>
    ''' Fills the PL sheet for the month and year chosen in NudMonth and NudYear, reading from
    ''' GL_REVENUE and GL_COM over SqlConnection1, which must already be open. The return value is
    ''' always the empty string, so callers learn of failure only through exceptions.
    ''' </summary>
    Private Function ProcessPL() As String
        ' Assigning to the function name sets the return value without leaving the function. No
        ' later line assigns it again, so any run that reaches End Function returns this empty
        ' string, and the result cannot tell a full fill apart from one whose queries found no
        ' rows.
        ProcessPL = ""

        ' Month and year are kept as strings. They serve both as SQL parameter values and, through
        ' Val, as numbers for the title line.
        Dim bln As String = NudMonth.Value.ToString '"10"  bulan
        ' AddWithValue later infers a string parameter from these String values, so the server
        ' receives text such as "2012" and "10", not numbers, and any conversion to the column
        ' types happens there. In the title, Val turns the same text into numbers, so month 2 of
        ' 2013 reads "AT  FEBRUARY  28,2013".
        Dim thn As String = NudYear.Value.ToString '"2012" ''tahun
        ' The array is indexed by month minus 1, so the month must lie between 1 and 12. A value
        ' outside that range throws IndexOutOfRangeException.
        Dim arrmonth As String() = New String(11) {"JANUARY", "FEBRUARY", "MARCH", "APRIL", "MAY", "JUNE", "JULY", "AUGUST", "SEPTEMBER", "OCTOBER", "NOVEMBER", "DECEMBER"}
        ' The workbook behind exl must contain a sheet named PL, or this lookup fails before
        ' anything is written.
        Dim exlws As xls.Worksheet = exl.Worksheets("PL")
        ' Select only brings PL to the front of the Excel window. Every write below goes through
        ' the exlws reference, so none of them depends on which sheet is active. Date.DaysInMonth
        ' in the title line throws ArgumentOutOfRangeException for a year outside 1 to 9999, and
        ' that stops the method before any query runs.
        exlws.Select()
        ' For a month of 10 and a year of 2012, the title reads "AT  OCTOBER  31,2012".
        ' DaysInMonth gives the last day of the month and accounts for leap years, so February
        ' 2012 yields 29.
        exlws.Range("D3").Value = "AT  " & arrmonth(Val(bln) - 1) & "  " & Date.DaysInMonth(Val(thn), Val(bln)) & "," & thn

        '-------------------------------------------------------ROW ACCOUNT-----------------------------------------
        Dim qry1 As String = "select BRANCH, AC_CODE, WT, AMT from dbo.GL_REVENUE where AC_CODE = '300000' and  YEAR = @YEAR and MONTH = @MONTH and BRANCH = @BRANCH"
        ' The queries differ only in the AC_CODE literal. Their order sets the sheet row: qry1
        ' fills row 7, qry2 row 8, and so on up to qry13 in row 19. Reordering them or inserting
        ' one shifts every later row.
        Dim qry2 As String = "select BRANCH, AC_CODE, WT, AMT from dbo.GL_REVENUE where AC_CODE = '310000' and  YEAR = @YEAR and MONTH = @MONTH and BRANCH = @BRANCH"
        ' qry3 to qry6 filter on the codes 310000.1 to 310000.4 and fill rows 9 to 12. The filter
        ' is an equality test, so each query returns only its own code. None of them is added into
        ' row 8, which qry2 fills from 310000 alone.
        Dim qry3 As String = "select BRANCH, AC_CODE, WT, AMT from dbo.GL_REVENUE where AC_CODE = '310000.1' and  YEAR = @YEAR and MONTH = @MONTH and BRANCH = @BRANCH"
        Dim qry4 As String = "select BRANCH, AC_CODE, WT, AMT from dbo.GL_REVENUE where AC_CODE = '310000.2' and  YEAR = @YEAR and MONTH = @MONTH and BRANCH = @BRANCH"
        Dim qry5 As String = "select BRANCH, AC_CODE, WT, AMT from dbo.GL_REVENUE where AC_CODE = '310000.3' and  YEAR = @YEAR and MONTH = @MONTH and BRANCH = @BRANCH"
        Dim qry6 As String = "select BRANCH, AC_CODE, WT, AMT from dbo.GL_REVENUE where AC_CODE = '310000.4' and  YEAR = @YEAR and MONTH = @MONTH and BRANCH = @BRANCH"
        ' qry7 (311200) fills row 13, the last row in which both the weight and the amount columns
        ' are written.
        Dim qry7 As String = "select BRANCH, AC_CODE, WT, AMT from dbo.GL_REVENUE where AC_CODE = '311200' and  YEAR = @YEAR and MONTH = @MONTH and BRANCH = @BRANCH"
        Dim qry8 As String = "select BRANCH, AC_CODE, WT, AMT from dbo.GL_REVENUE where AC_CODE = '311399' and  YEAR = @YEAR and MONTH = @MONTH and BRANCH = @BRANCH"
        ' qry9, qry10 and qry11 (311810, 311820, 311830) fill rows 15, 16 and 17 in that order.
        Dim qry9 As String = "select BRANCH, AC_CODE, WT, AMT from dbo.GL_REVENUE where AC_CODE = '311810' and  YEAR = @YEAR and MONTH = @MONTH and BRANCH = @BRANCH"
        Dim qry10 As String = "select BRANCH, AC_CODE, WT, AMT from dbo.GL_REVENUE where AC_CODE = '311820' and  YEAR = @YEAR and MONTH = @MONTH and BRANCH = @BRANCH"
        Dim qry11 As String = "select BRANCH, AC_CODE, WT, AMT from dbo.GL_REVENUE where AC_CODE = '311830' and  YEAR = @YEAR and MONTH = @MONTH and BRANCH = @BRANCH"
        ' qry12 (331100) fills row 18, the last row that all five revenue branch blocks write.
        Dim qry12 As String = "select BRANCH, AC_CODE, WT, AMT from dbo.GL_REVENUE where AC_CODE = '331100' and  YEAR = @YEAR and MONTH = @MONTH and BRANCH = @BRANCH"
        Dim qry13 As String = "select BRANCH, AC_CODE, WT, AMT from dbo.GL_REVENUE where AC_CODE = '331200' and  YEAR = @YEAR and MONTH = @MONTH and BRANCH = @BRANCH"
        Dim qry14 As String = "select BRANCH, AC_CODE, WT, AMT from dbo.GL_REVENUE where AC_CODE = '371200' and  YEAR = @YEAR and MONTH = @MONTH and BRANCH = @BRANCH"
        Dim qry15 As String = "select BRANCH, AC_CODE, WT, AMT from dbo.GL_REVENUE where AC_CODE = '371102' and  YEAR = @YEAR and MONTH = @MONTH and BRANCH = @BRANCH"

        ' One reader variable is shared by every query. Each reader is closed before the next
        ' ExecuteReader because a connection allows only one open reader at a time unless multiple
        ' active result sets are enabled. Dropping any Close makes the next ExecuteReader throw.
        Dim dr As SqlClient.SqlDataReader
        ' REVENUE CSM
        Dim commps As SqlClient.SqlCommand = SqlConnection1.CreateCommand
        ' Each branch gets its own command with the same three parameters. Only CommandText
        ' changes between queries, so the parameter values set here apply to every query run on
        ' this command.
        commps.Parameters.AddWithValue("@BRANCH", "CSM")
        ' Each branch command gets its own parameters carrying the same thn and bln. Changing the
        ' period therefore touches only those two variables, while changing a branch means editing
        ' the literal in that block's @BRANCH line.
        commps.Parameters.AddWithValue("@YEAR", thn)
        commps.Parameters.AddWithValue("@MONTH", bln)
        ' qry1 (account 300000) runs first and fills row 7, the top row of the revenue block.
        commps.CommandText = qry1
        ' The query has no ORDER BY. When several rows match the same branch, account and period,
        ' the server decides which one comes first, and so which one reaches the sheet.
        dr = commps.ExecuteReader
        ' Only the first row is read. When no row exists for the branch, account and period, the E
        ' and F cells are not written and keep whatever the sheet already held. Unlike the
        ' component block, this block clears nothing first.
        If dr.Read Then
            ' Val of the column text turns a zero or a NULL into blank cells, because
            ' DBNull.ToString gives an empty string and Val of that is 0. Any other value is
            ' written unchanged, so it keeps its database type in the cell. IIf evaluates both
            ' arms, which is harmless here because neither has side effects.
            exlws.Range("E7").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            ' For an AMT of 1250.5, Val("1250.5") is 1250.5, not 0, so F7 receives the value
            ' itself. A negative amount such as -40 gives Val -40 and is written too, since only a
            ' result of exactly 0 is blanked.
            exlws.Range("F7").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps.CommandText = qry2
        ' The method has no error handling. If any ExecuteReader throws, the cells filled by
        ' earlier queries stay written and every later cell keeps its old content.
        dr = commps.ExecuteReader
        ' When a row exists but WT reads as text such as "0.000", Val gives 0 and E8 is set to an
        ' empty string, which wipes any number the sheet held there. When no row exists, E8 is not
        ' touched at all.
        If dr.Read Then
            exlws.Range("E8").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            ' F8 holds the amount for account 310000. An AMT of 0 sets it to an empty string, so
            ' the sheet shows a blank rather than 0 for that account.
            exlws.Range("F8").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps.CommandText = qry3
        dr = commps.ExecuteReader
        If dr.Read Then
            exlws.Range("E9").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("F9").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps.CommandText = qry4
        dr = commps.ExecuteReader
        If dr.Read Then
            exlws.Range("E10").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("F10").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps.CommandText = qry5
        dr = commps.ExecuteReader
        If dr.Read Then
            exlws.Range("E11").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("F11").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps.CommandText = qry6
        dr = commps.ExecuteReader
        If dr.Read Then
            exlws.Range("E12").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("F12").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps.CommandText = qry7
        dr = commps.ExecuteReader
        If dr.Read Then
            exlws.Range("E13").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("F13").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps.CommandText = qry8
        dr = commps.ExecuteReader
        If dr.Read Then
            ' From qry8 onward, rows 14 to 18, only the weight is written. The amount column of
            ' these rows is never touched by this method.
            exlws.Range("E14").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps.CommandText = qry9
        dr = commps.ExecuteReader
        If dr.Read Then
            exlws.Range("E15").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps.CommandText = qry10
        dr = commps.ExecuteReader
        If dr.Read Then
            exlws.Range("E16").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps.CommandText = qry11
        dr = commps.ExecuteReader
        If dr.Read Then
            exlws.Range("E17").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps.CommandText = qry12
        dr = commps.ExecuteReader
        If dr.Read Then
            exlws.Range("E18").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        ' commps is not used after this Close. CSM1 gets a new command of its own rather than a
        ' changed @BRANCH on this one, so the CSM value stays on the old command and cannot carry
        ' into the next block.
        dr.Close()
        ' REVENUE CSM1
        Dim commps1 As SqlClient.SqlCommand = SqlConnection1.CreateCommand
        ' This block matches the CSM block row for row, with the branch value and the target
        ' columns changed.
        commps1.Parameters.AddWithValue("@BRANCH", "CSM1")
        commps1.Parameters.AddWithValue("@YEAR", thn)
        commps1.Parameters.AddWithValue("@MONTH", bln)
        ' qry1 is set again because commps1 is a new command with no text yet. The queries run in
        ' the same order as for CSM, so rows 7 to 18 line up across all branch columns.
        commps1.CommandText = qry1
        dr = commps1.ExecuteReader
        If dr.Read Then
            ' A CSM1 row for account 300000 with WT 3 and AMT 0 writes 3 to G7 and an empty string
            ' to H7.
            exlws.Range("G7").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("H7").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps1.CommandText = qry2
        dr = commps1.ExecuteReader
        If dr.Read Then
            exlws.Range("G8").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("H8").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps1.CommandText = qry3
        dr = commps1.ExecuteReader
        If dr.Read Then
            exlws.Range("G9").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("H9").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps1.CommandText = qry4
        dr = commps1.ExecuteReader
        If dr.Read Then
            exlws.Range("G10").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("H10").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps1.CommandText = qry5
        dr = commps1.ExecuteReader
        If dr.Read Then
            exlws.Range("G11").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("H11").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps1.CommandText = qry6
        dr = commps1.ExecuteReader
        If dr.Read Then
            exlws.Range("G12").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("H12").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps1.CommandText = qry7
        dr = commps1.ExecuteReader
        If dr.Read Then
            exlws.Range("G13").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("H13").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps1.CommandText = qry8
        dr = commps1.ExecuteReader
        If dr.Read Then
            exlws.Range("G14").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps1.CommandText = qry9
        dr = commps1.ExecuteReader
        If dr.Read Then
            exlws.Range("G15").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps1.CommandText = qry10
        dr = commps1.ExecuteReader
        If dr.Read Then
            exlws.Range("G16").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps1.CommandText = qry11
        dr = commps1.ExecuteReader
        If dr.Read Then
            exlws.Range("G17").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps1.CommandText = qry12
        dr = commps1.ExecuteReader
        If dr.Read Then
            exlws.Range("G18").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        ' REVENUE CSM2
        Dim commps2 As SqlClient.SqlCommand = SqlConnection1.CreateCommand
        commps2.Parameters.AddWithValue("@BRANCH", "CSM2")
        commps2.Parameters.AddWithValue("@YEAR", thn)
        commps2.Parameters.AddWithValue("@MONTH", bln)
        commps2.CommandText = qry1
        dr = commps2.ExecuteReader
        If dr.Read Then
            exlws.Range("I7").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("J7").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps2.CommandText = qry2
        dr = commps2.ExecuteReader
        If dr.Read Then
            exlws.Range("I8").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("J8").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps2.CommandText = qry3
        dr = commps2.ExecuteReader
        If dr.Read Then
            exlws.Range("I9").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("J9").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps2.CommandText = qry4
        dr = commps2.ExecuteReader
        If dr.Read Then
            exlws.Range("I10").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("J10").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps2.CommandText = qry5
        dr = commps2.ExecuteReader
        If dr.Read Then
            exlws.Range("I11").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("J11").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps2.CommandText = qry6
        dr = commps2.ExecuteReader
        If dr.Read Then
            exlws.Range("I12").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("J12").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps2.CommandText = qry7
        dr = commps2.ExecuteReader
        If dr.Read Then
            exlws.Range("I13").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("J13").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps2.CommandText = qry8
        dr = commps2.ExecuteReader
        If dr.Read Then
            exlws.Range("I14").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps2.CommandText = qry9
        dr = commps2.ExecuteReader
        If dr.Read Then
            exlws.Range("I15").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps2.CommandText = qry10
        dr = commps2.ExecuteReader
        If dr.Read Then
            exlws.Range("I16").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps2.CommandText = qry11
        dr = commps2.ExecuteReader
        If dr.Read Then
            exlws.Range("I17").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps2.CommandText = qry12
        dr = commps2.ExecuteReader
        If dr.Read Then
            exlws.Range("I18").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        ' REVENUE CSM3
        Dim commps3 As SqlClient.SqlCommand = SqlConnection1.CreateCommand
        ' CSM3 figures land in K and L. This command runs thirteen queries, one more than the CSM1
        ' and CSM2 commands.
        commps3.Parameters.AddWithValue("@BRANCH", "CSM3")
        commps3.Parameters.AddWithValue("@YEAR", thn)
        commps3.Parameters.AddWithValue("@MONTH", bln)
        commps3.CommandText = qry1
        dr = commps3.ExecuteReader
        If dr.Read Then
            exlws.Range("K7").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("L7").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps3.CommandText = qry2
        dr = commps3.ExecuteReader
        If dr.Read Then
            exlws.Range("K8").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("L8").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps3.CommandText = qry3
        dr = commps3.ExecuteReader
        If dr.Read Then
            exlws.Range("K9").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("L9").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps3.CommandText = qry4
        dr = commps3.ExecuteReader
        If dr.Read Then
            exlws.Range("K10").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("L10").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps3.CommandText = qry5
        dr = commps3.ExecuteReader
        If dr.Read Then
            exlws.Range("K11").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("L11").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps3.CommandText = qry6
        dr = commps3.ExecuteReader
        If dr.Read Then
            exlws.Range("K12").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("L12").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps3.CommandText = qry7
        dr = commps3.ExecuteReader
        If dr.Read Then
            exlws.Range("K13").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("L13").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps3.CommandText = qry8
        dr = commps3.ExecuteReader
        If dr.Read Then
            exlws.Range("K14").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps3.CommandText = qry9
        dr = commps3.ExecuteReader
        If dr.Read Then
            exlws.Range("K15").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps3.CommandText = qry10
        dr = commps3.ExecuteReader
        If dr.Read Then
            exlws.Range("K16").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps3.CommandText = qry11
        dr = commps3.ExecuteReader
        If dr.Read Then
            exlws.Range("K17").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps3.CommandText = qry12
        dr = commps3.ExecuteReader
        If dr.Read Then
            exlws.Range("K18").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        ' Row 19 (qry13) is filled only for CSM3 and the branch "5". CSM, CSM1 and CSM2 leave K19
        ' and the other row 19 cells in their columns alone.
        commps3.CommandText = qry13
        ' Only the weight of account 331200 is written, to K19. No amount for this account is read
        ' or written in column L.
        dr = commps3.ExecuteReader
        If dr.Read Then
            exlws.Range("K19").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()

        ' REVENUE CS
        Dim commps4 As SqlClient.SqlCommand = SqlConnection1.CreateCommand
        ' The branch value here is "5", not a CSM name, and its figures go to columns M and N.
        commps4.Parameters.AddWithValue("@BRANCH", "5")
        ' The value is passed as the string "5", in the same way as the CSM names, not as a
        ' number.
        commps4.Parameters.AddWithValue("@YEAR", thn)
        commps4.Parameters.AddWithValue("@MONTH", bln)
        ' Columns M and N also take the CSM4 component figures in rows 27 to 30. Branch "5" uses
        ' rows 7 to 19 there, so the two share columns without sharing cells.
        commps4.CommandText = qry1
        dr = commps4.ExecuteReader
        If dr.Read Then
            exlws.Range("M7").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("N7").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps4.CommandText = qry2
        dr = commps4.ExecuteReader
        If dr.Read Then
            exlws.Range("M8").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("N8").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps4.CommandText = qry3
        dr = commps4.ExecuteReader
        If dr.Read Then
            exlws.Range("M9").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("N9").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps4.CommandText = qry4
        dr = commps4.ExecuteReader
        If dr.Read Then
            exlws.Range("M10").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("N10").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps4.CommandText = qry5
        dr = commps4.ExecuteReader
        If dr.Read Then
            exlws.Range("M11").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("N11").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps4.CommandText = qry6
        dr = commps4.ExecuteReader
        If dr.Read Then
            exlws.Range("M12").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("N12").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps4.CommandText = qry7
        dr = commps4.ExecuteReader
        If dr.Read Then
            exlws.Range("M13").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
            exlws.Range("N13").Value = IIf(Val(dr("AMT").ToString) = 0, "", dr("AMT"))
        End If
        dr.Close()
        commps4.CommandText = qry8
        dr = commps4.ExecuteReader
        If dr.Read Then
            exlws.Range("M14").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps4.CommandText = qry9
        dr = commps4.ExecuteReader
        If dr.Read Then
            exlws.Range("M15").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps4.CommandText = qry10
        dr = commps4.ExecuteReader
        If dr.Read Then
            exlws.Range("M16").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps4.CommandText = qry11
        dr = commps4.ExecuteReader
        If dr.Read Then
            exlws.Range("M17").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps4.CommandText = qry12
        dr = commps4.ExecuteReader
        If dr.Read Then
            exlws.Range("M18").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        dr.Close()
        commps4.CommandText = qry13
        dr = commps4.ExecuteReader
        If dr.Read Then
            ' M19 is the last revenue cell. Across all five branch blocks, revenue writes stay
            ' within rows 7 to 19 of columns E to N.
            exlws.Range("M19").Value = IIf(Val(dr("WT").ToString) = 0, "", dr("WT"))
        End If
        ' After this Close no reader is open on SqlConnection1, which commps5 needs before its
        ' first ExecuteReader.
        dr.Close()

        '-------------------------------------------------------COMPONENT-----------------------------------------
        Dim commps5 As SqlClient.SqlCommand = SqlConnection1.CreateCommand
        ' Columns are read by name from select *. If GL_COM lacks any of the named columns, the
        ' SqlDataReader indexer throws IndexOutOfRangeException at the first read of that name.
        commps5.CommandText = "select * from GL_COM where YEAR = @YEAR and MONTH = @MONTH and BRANCH = @BRANCH"
        ' One command with a fixed query serves all five component branches, and only the @BRANCH
        ' value changes between runs. The revenue block instead creates a command per branch and
        ' swaps the query text.
        commps5.Parameters.AddWithValue("@YEAR", thn)
        ' @YEAR and @MONTH here are string parameters inferred by AddWithValue, while @BRANCH
        ' below is declared VarChar. The revenue commands send their branch through AddWithValue,
        ' which makes it NVarChar instead.
        commps5.Parameters.AddWithValue("@MONTH", bln)
        ' The branch parameter is created once without a value and reassigned before each
        ' ExecuteReader. It must be set before the first call.
        commps5.Parameters.Add("@BRANCH", SqlDbType.VarChar)
        ' CSM
        exlws.Range("E27:N31").ClearContents()
        ' Clearing E27:N31 before the first query means a branch with no GL_COM row for the period
        ' shows blanks instead of figures from an earlier run. Row 31 lies inside the cleared
        ' range, but nothing below writes it, so it ends empty.
        commps5.Parameters("@BRANCH").Value = "CSM"
        ' The clear runs once for all five branches. If a later branch throws, the columns of that
        ' branch and those to its right stay cleared, while those to its left are already filled.
        dr = commps5.ExecuteReader
        ' Rows 27 to 30 take MC, FG, CLAIM and ADJ in that order, weight in the first column of
        ' the branch pair and amount in the second. A zero or NULL stays blank because of the
        ' clear above.
        If dr.Read Then
            ' With MC_WT 2.5 and MC_AMT NULL, Val("2.5") is 2.5, so E27 gets 2.5. DBNull gives ""
            ' and Val gives 0, so F27 gets an empty string, the same as its cleared state.
            exlws.Range("E27").Value = IIf(Val(dr("MC_WT").ToString) = 0, "", dr("MC_WT"))
            exlws.Range("F27").Value = IIf(Val(dr("MC_AMT").ToString) = 0, "", dr("MC_AMT"))
            exlws.Range("E28").Value = IIf(Val(dr("FG_WT").ToString) = 0, "", dr("FG_WT"))
            exlws.Range("F28").Value = IIf(Val(dr("FG_AMT").ToString) = 0, "", dr("FG_AMT"))
            exlws.Range("E29").Value = IIf(Val(dr("CLAIM_WT").ToString) = 0, "", dr("CLAIM_WT"))
            exlws.Range("F29").Value = IIf(Val(dr("CLAIM_AMT").ToString) = 0, "", dr("CLAIM_AMT"))
            exlws.Range("E30").Value = IIf(Val(dr("ADJ_WT").ToString) = 0, "", dr("ADJ_WT"))
            ' A negative adjustment such as -15 gives Val -15, not 0, so F30 receives -15. Only an
            ' exact zero or a NULL is left blank.
            exlws.Range("F30").Value = IIf(Val(dr("ADJ_AMT").ToString) = 0, "", dr("ADJ_AMT"))
        End If
        dr.Close()
        'CSM1
        commps5.Parameters("@BRANCH").Value = "CSM1"
        dr = commps5.ExecuteReader
        If dr.Read Then
            ' CSM1 component figures go to G and H, the same column pair as its revenue figures.
            exlws.Range("G27").Value = IIf(Val(dr("MC_WT").ToString) = 0, "", dr("MC_WT"))
            exlws.Range("H27").Value = IIf(Val(dr("MC_AMT").ToString) = 0, "", dr("MC_AMT"))
            exlws.Range("G28").Value = IIf(Val(dr("FG_WT").ToString) = 0, "", dr("FG_WT"))
            exlws.Range("H28").Value = IIf(Val(dr("FG_AMT").ToString) = 0, "", dr("FG_AMT"))
            exlws.Range("G29").Value = IIf(Val(dr("CLAIM_WT").ToString) = 0, "", dr("CLAIM_WT"))
            exlws.Range("H29").Value = IIf(Val(dr("CLAIM_AMT").ToString) = 0, "", dr("CLAIM_AMT"))
            exlws.Range("G30").Value = IIf(Val(dr("ADJ_WT").ToString) = 0, "", dr("ADJ_WT"))
            exlws.Range("H30").Value = IIf(Val(dr("ADJ_AMT").ToString) = 0, "", dr("ADJ_AMT"))
        End If
        dr.Close()
        'CSM2
        commps5.Parameters("@BRANCH").Value = "CSM2"
        dr = commps5.ExecuteReader
        If dr.Read Then
            exlws.Range("I27").Value = IIf(Val(dr("MC_WT").ToString) = 0, "", dr("MC_WT"))
            exlws.Range("J27").Value = IIf(Val(dr("MC_AMT").ToString) = 0, "", dr("MC_AMT"))
            exlws.Range("I28").Value = IIf(Val(dr("FG_WT").ToString) = 0, "", dr("FG_WT"))
            exlws.Range("J28").Value = IIf(Val(dr("FG_AMT").ToString) = 0, "", dr("FG_AMT"))
            exlws.Range("I29").Value = IIf(Val(dr("CLAIM_WT").ToString) = 0, "", dr("CLAIM_WT"))
            exlws.Range("J29").Value = IIf(Val(dr("CLAIM_AMT").ToString) = 0, "", dr("CLAIM_AMT"))
            exlws.Range("I30").Value = IIf(Val(dr("ADJ_WT").ToString) = 0, "", dr("ADJ_WT"))
            exlws.Range("J30").Value = IIf(Val(dr("ADJ_AMT").ToString) = 0, "", dr("ADJ_AMT"))
        End If
        dr.Close()
        'CSM3
        commps5.Parameters("@BRANCH").Value = "CSM3"
        dr = commps5.ExecuteReader
        If dr.Read Then
            ' CSM3 component figures go to K and L.
            exlws.Range("K27").Value = IIf(Val(dr("MC_WT").ToString) = 0, "", dr("MC_WT"))
            exlws.Range("L27").Value = IIf(Val(dr("MC_AMT").ToString) = 0, "", dr("MC_AMT"))
            exlws.Range("K28").Value = IIf(Val(dr("FG_WT").ToString) = 0, "", dr("FG_WT"))
            exlws.Range("L28").Value = IIf(Val(dr("FG_AMT").ToString) = 0, "", dr("FG_AMT"))
            exlws.Range("K29").Value = IIf(Val(dr("CLAIM_WT").ToString) = 0, "", dr("CLAIM_WT"))
            exlws.Range("L29").Value = IIf(Val(dr("CLAIM_AMT").ToString) = 0, "", dr("CLAIM_AMT"))
            exlws.Range("K30").Value = IIf(Val(dr("ADJ_WT").ToString) = 0, "", dr("ADJ_WT"))
            exlws.Range("L30").Value = IIf(Val(dr("ADJ_AMT").ToString) = 0, "", dr("ADJ_AMT"))
        End If
        dr.Close()
        'Csm4
        commps5.Parameters("@BRANCH").Value = "CSM4"
        dr = commps5.ExecuteReader
        If dr.Read Then
            exlws.Range("M27").Value = IIf(Val(dr("MC_WT").ToString) = 0, "", dr("MC_WT"))
            exlws.Range("N27").Value = IIf(Val(dr("MC_AMT").ToString) = 0, "", dr("MC_AMT"))
            exlws.Range("M28").Value = IIf(Val(dr("FG_WT").ToString) = 0, "", dr("FG_WT"))
            exlws.Range("N28").Value = IIf(Val(dr("FG_AMT").ToString) = 0, "", dr("FG_AMT"))
            exlws.Range("M29").Value = IIf(Val(dr("CLAIM_WT").ToString) = 0, "", dr("CLAIM_WT"))
            exlws.Range("N29").Value = IIf(Val(dr("CLAIM_AMT").ToString) = 0, "", dr("CLAIM_AMT"))
            exlws.Range("M30").Value = IIf(Val(dr("ADJ_WT").ToString) = 0, "", dr("ADJ_WT"))
            exlws.Range("N30").Value = IIf(Val(dr("ADJ_AMT").ToString) = 0, "", dr("ADJ_AMT"))
        End If
        ' SqlConnection1 is neither opened nor closed by this method. It stays open for the
        ' caller, as it was on entry.
        dr.Close()


    End Function
End Class
