''' <summary>
''' Drives the ASC screen (Form2). OnAsc starts the main window, opens the ASC screen, sets a year
''' and February on it, runs the given clicks and then closes both windows. Meanwhile Session
''' answers each dialog and keeps the text it showed. Tests that need data put their own ledger
''' year, so their rows don't mix.
''' </summary>
Public Class Form2Tests

    ''' <summary>
    ''' Opens the ASC screen from the main window, runs the action on it, then closes it and the main window.
    ''' </summary>
    Private Shared Sub OnAsc(ByVal s As Session, ByVal year As Integer, ByVal action As Action(Of Form2))
        Dim main = s.Start()
        main.BtnASC.PerformClick()
        Dim asc = Application.OpenForms.OfType(Of Form2).Single
        ' The ASC screen has period spinners of its own, set here apart from the main window's
        ' period.
        asc.NudYear.Value = year
        asc.NudMonth.Value = 2
        action(asc)
        asc.BtnClose.PerformClick()
        main.Close()
    End Sub

    <Fact>
    Public Sub ProcessWithoutAWorkbookAsksForOne()
        Session.Run(Sub(s)
                        OnAsc(s, 2030, Sub(asc) asc.BtnProcess.PerformClick())
                        Assert.Equal({"กรุณาเปิดไฟล์ Excel ขึ้นมาก่อน"}, s.Messages)
                    End Sub)
    End Sub

    <Fact>
    Public Sub ProcessFillsTheTypeAndAmountOfEachOldAccount()
        Session.PutLedger(2041)
        For Each old In {"100001", "100002", "400001"}
            Session.Sql("INSERT INTO GL_CHART_OLD (OLD_NO, OLD_NAME, T9) VALUES (@p0, @p0, '')", old)
        Next
        Dim book = Session.NewWorkbook
        Session.Run(Sub(s) OnAsc(s, 2041, Sub(asc)
                                              s.FileToOpen = book
                                              asc.BtnLoad.PerformClick()
                                              asc.BtnProcess.PerformClick()
                                          End Sub))
        ' Rows from 11 on follow the three old accounts. 100001 (1111) has no February item yet
        ' still gets D and 0, 100002 (1112) gets its debit 50 and 400001 (4111) its credit 150.
        ' Row 14 stays empty.
        Assert.Equal({CObj("D"), 0.0, "D", 50.0, "C", 150.0, Nothing}, {"F11", "G11", "F12", "G12", "F13", "G13", "F14"}.Select(Function(c) Session.Cell(book, 1, c)))
    End Sub

    <Fact>
    Public Sub CheckShowsEachPostedAccount()
        Session.PutLedger(2042)
        Dim table As DataTable = Nothing
        Session.Run(Sub(s) OnAsc(s, 2042, Sub(asc)
                                              asc.BtnCheck.PerformClick()
                                              table = s.CheckTable
                                          End Sub))
        ' Unlike Process, Check lists only accounts with February postings, so 1111, posted in
        ' months 1 and 3, is absent.
        Assert.Equal({"1112 D 50", "4111 C 150"}, table.Rows.Cast(Of DataRow).Select(Function(r) r("ACC_NO") & " " & r("GL_TYPE") & " " & r("TR_AMT")))
    End Sub

End Class
