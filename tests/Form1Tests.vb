Imports DALDATRA.My

Public Class Form1Tests

    <Fact>
    Public Sub StartShowsTheConnectedServerAndToday()
        Session.Run(Sub(s)
                        Dim main = MyProject.Forms.Form1
                        main.Show()
                        Assert.Equal("CS_GL_CODEMAKER3 on 127.0.0.1 (SQL Server stand-in)", main.LblServer.Text)
                        Assert.Equal(Date.Now.Month, main.NudMonth.Value)
                        Assert.Equal(Date.Now.Year, main.NudYear.Value)
                        Assert.Contains("127.0.0.1,14330", main.SqlConnection1.ConnectionString)
                        Assert.Empty(s.Messages)
                        main.Close()
                    End Sub)
    End Sub

    <Fact>
    Public Sub ProcessScrapWritesTheMonthsRow()
        Session.Sql("INSERT INTO GL_SCRAP (YEAR, MONTH, BRANCH, IN_WT, OUT_WT) VALUES (@p0, @p1, @p2, @p3, @p4)", 2031, 3, "CSM1", 12.5, 4)
        Dim book = Session.NewWorkbook
        Session.Run(Sub(s)
                        Dim main = MyProject.Forms.Form1
                        main.Show()
                        s.FileToOpen = book
                        main.BtnLoad.PerformClick()
                        main.NudYear.Value = 2031
                        main.NudMonth.Value = 3
                        main.BtnProcessScrap.PerformClick()
                        main.Close()
                    End Sub)
        Assert.Equal(CObj(4.0), Session.Cell(book, "SCRAP", "G9"))
        Assert.Equal(CObj(12.5), Session.Cell(book, "SCRAP", "H9"))
    End Sub

End Class
