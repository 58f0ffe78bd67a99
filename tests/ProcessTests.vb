Imports System.Data.SqlClient

Public Class ProcessTests

    ''' <summary>
    ''' Puts the ledger of the year, runs the step on a new workbook for February and returns the saved workbook.
    ''' </summary>
    Private Shared Function Process(ByVal year As Integer, ByVal button As Func(Of Form1, Button), Optional ByVal messages As List(Of String) = Nothing) As String
        ' Each test uses its own year, so the ledger rows it puts never mix with another test's.
        ' Start leaves the month at February.
        Session.PutLedger(year)
        Dim book = Session.NewWorkbook
        Session.Run(Sub(s)
                        Dim main = s.Start(book, year)
                        button(main).PerformClick()
                        main.Close()
                        ' Messages are copied out inside Run, because the Session exists only on
                        ' its UI thread.
                        If messages IsNot Nothing Then messages.AddRange(s.Messages)
                    End Sub)
        Return book
    End Function

    <Fact>
    Public Sub ProcessIsFillsSheets1To6AndClearsDownToTheOldMarker()
        Dim book = Process(2034, Function(main) main.BtnProcessGPL)
        ' The title ends with February and the year. Rows start at 3 with level-2 account 41,
        ' whose G column carries 4111's credit of 150 as -150, and the end marker follows the last
        ' row in A5.
        Assert.Equal("                   AS ENDING OF FEBRUARY, 2034", Session.Cell(book, 1, "D1"))
        Assert.Equal({CObj(41.0), "SALES", Nothing, Nothing, -150.0}, {"A3", "B3", "E3", "F3", "G3"}.Select(Function(c) Session.Cell(book, 1, c)))
        Assert.Equal({CObj(4111.0), -150.0, Nothing}, {"A4", "E4", "G4"}.Select(Function(c) Session.Cell(book, 1, c)))
        Assert.Equal(CObj(Chr(26).ToString), Session.Cell(book, 1, "A5"))
        Assert.Null(Session.Cell(book, 2, "E4"))
        Assert.Equal(CObj(-150.0), Session.Cell(book, 3, "E4"))
        ' Running again for 2099, a year with no ledger, writes the end marker at A3 and empties
        ' every row down to where the old marker stood.
        Session.Run(Sub(s)
                        Dim main = s.Start(book, 2099)
                        main.BtnProcessGPL.PerformClick()
                        main.Close()
                    End Sub)
        Assert.Equal({CObj(Chr(26).ToString), Nothing, Nothing, Nothing}, {"A3", "G3", "A4", "A5"}.Select(Function(c) Session.Cell(book, 1, c)))
    End Sub

    <Fact>
    Public Sub ProcessBsFillsSheets7To12WithEachLevelsBalance()
        Dim book = Process(2035, Function(main) main.BtnProcessGBS)
        ' Balances run through February: 1111 has 100 from month 1 and 1112 has 50 from month 2,
        ' so parent 111 and group 11 total 150. The 30 that 1111 gets in month 3 is left out.
        Assert.Equal({CObj(11.0), 150.0, 111.0, 150.0, 1111.0, 100.0, 50.0, Chr(26).ToString}, {"A3", "G3", "A4", "F4", "A5", "E5", "E6", "A7"}.Select(Function(c) Session.Cell(book, 7, c)))
        ' Sheet 8 holds only the branch 0 item of 1111, so 1112's branch 1 amount leaves E6 empty.
        Assert.Equal({CObj(100.0), 100.0, Nothing}, {"G3", "E5", "E6"}.Select(Function(c) Session.Cell(book, 8, c)))
    End Sub

    <Fact>
    Public Sub ProcessTbFillsSheets13To18WithTheTrialBalance()
        Dim book = Process(2036, Function(main) main.BtnProcessGTB)
        ' For 1111, the 100 from month 1 comes forward in C, February adds nothing in D and E, and
        ' F and H carry 100.
        Assert.Equal({CObj(1111.0), "CASH ON HAND", 100.0, 0.0, 0.0, 100.0, 0.0, 100.0, 0.0}, {"A6", "B6", "C6", "D6", "E6", "F6", "G6", "H6", "I6"}.Select(Function(c) Session.Cell(book, 13, c)))
        Assert.Equal({CObj(4111.0), 150.0, 150.0, 150.0, 6111.0, Chr(26).ToString}, {"A8", "E8", "G8", "I8", "A9", "A10"}.Select(Function(c) Session.Cell(book, 13, c)))
        Assert.Equal({CObj(100.0), 0.0}, {"C6", "D7"}.Select(Function(c) Session.Cell(book, 14, c)))
        Assert.Equal({CObj(50.0), 50.0}, {"D7", "H7"}.Select(Function(c) Session.Cell(book, 15, c)))
    End Sub

    <Fact>
    Public Sub ProcessPlFillsTheBranchesPflSheets()
        Dim book = Process(2037, Function(main) main.BtnProcessPL)
        ' Only February rows count. Branch CSM's 5 and 600 go to PFL (HO) and CSM1's 2 and 80 to
        ' PFL (BR1), the month-1 row of 10 and 1000 is left out, and BR2 stays empty.
        Assert.Equal({CObj("300000"), "SALES", 5.0, 600.0, Nothing}, {"A3", "B3", "C3", "D3", "A4"}.Select(Function(c) Session.Cell(book, "PFL (HO)", c)))
        Assert.Equal({CObj("310000"), 2.0, 80.0}, {"A3", "C3", "D3"}.Select(Function(c) Session.Cell(book, "PFL (BR1)", c)))
        Assert.Null(Session.Cell(book, "PFL (BR2)", "A3"))
    End Sub

    <Fact>
    Public Sub ProcessCgsFillsTheBranchesCgsSheets()
        Dim book = Process(2038, Function(main) main.BtnProcessCGS)
        Assert.Equal({CObj("300000"), "SALES", 5.0, 600.0, Nothing}, {"A3", "B3", "C3", "D3", "A4"}.Select(Function(c) Session.Cell(book, "CGS (HO)", c)))
        Assert.Equal({CObj("310000"), 2.0, 80.0}, {"A3", "C3", "D3"}.Select(Function(c) Session.Cell(book, "CGS (BR1)", c)))
    End Sub

    <Fact>
    Public Sub ProcessInventoryFillsTheMonthsColumns()
        Dim book = Process(2039, Function(main) main.BtnProcessInventory)
        ' The two CR rows sum to 100 in, 40 out, 80 balance and 2000 amount, and I10 is 2000 / 80
        ' = 25. For GI, the zero out weight and zero amount leave H52, I53 and I54 empty.
        Assert.Equal({CObj(100.0), 40.0, 80.0, 2000.0, 25.0}, {"G8", "H8", "I8", "I9", "I10"}.Select(Function(c) Session.Cell(book, "INVENTORY", c)))
        Assert.Equal({CObj(10.0), Nothing, 10.0, Nothing, Nothing}, {"G52", "H52", "I52", "I53", "I54"}.Select(Function(c) Session.Cell(book, "INVENTORY", c)))
    End Sub

    <Fact>
    Public Sub ProcessScrapFillsTheMonthsRow()
        Dim book = Process(2031, Function(main) main.BtnProcessScrap)
        ' G and H sum the two CSM1 rows: 4 + 1 = 5 and 12.5 + 0 = 12.5.
        Assert.Equal({Nothing, Nothing, CObj(5.0), 12.5, Nothing}, {"C8", "D8", "G8", "H8", "K8"}.Select(Function(c) Session.Cell(book, "SCRAP", c)))
    End Sub

    <Fact>
    Public Sub ProcessAllRunsEveryStepOnOneConnection()
        Dim messages As New List(Of String)
        Dim lblTime As String = Nothing
        Dim book = Process(2040, Function(main)
                                     ' LblTime is read in FormClosed, while the closing window
                                     ' still holds the elapsed time.
                                     AddHandler main.FormClosed, Sub() lblTime = main.LblTime.Text
                                     Return main.BtnProcess
                                 End Function, messages)
        Assert.Equal("ดำเนินการเรียบร้อยแล้ว", messages.Last)
        Assert.Matches("^\d+m:\d+s:\d+ms$", lblTime)
        ' One cell from each step's sheets shows that every step wrote its results.
        Assert.Equal(CObj(-150.0), Session.Cell(book, 1, "E4"))
        Assert.Equal(CObj(100.0), Session.Cell(book, 7, "E5"))
        Assert.Equal(CObj(100.0), Session.Cell(book, 13, "C6"))
        Assert.Equal(CObj(600.0), Session.Cell(book, "PFL (HO)", "D3"))
        Assert.Equal(CObj(600.0), Session.Cell(book, "CGS (HO)", "D3"))
        Assert.Equal(CObj(80.0), Session.Cell(book, "INVENTORY", "I8"))
        Assert.Equal(CObj(5.0), Session.Cell(book, "SCRAP", "G8"))
    End Sub

    <Fact>
    Public Sub AnUnknownProcedureAnswersAnError()
        ' A stored procedure unknown to the server must fail with a SqlException that names it.
        Using connection As New SqlConnection(Session.ConnectionString), command = connection.CreateCommand
            command.CommandType = CommandType.StoredProcedure
            command.CommandText = "[GL04Z_SELECT]"
            connection.Open()
            Assert.Contains("GL04Z_SELECT", Assert.Throws(Of SqlException)(Sub() command.ExecuteReader()).Message)
        End Using
    End Sub

End Class
