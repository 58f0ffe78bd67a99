Imports System.IO

Public Class Form1Tests

    <Fact>
    Public Sub StartShowsTheConnectedServerAndToday()
        ' Session.Run gives each test a UI thread of its own, so My.Forms hands out a fresh
        ' default Form1 here.
        Session.Run(Sub(s)
                        Dim main = Global.DALDATRA.My.MyProject.Forms.Form1
                        main.Show()
                        Assert.Equal("CS_GL_CODEMAKER3 on 127.0.0.1 (SQL Server stand-in)", main.LblServer.Text)
                        Assert.Equal(Date.Now.Month, main.NudMonth.Value)
                        Assert.Equal(Date.Now.Year, main.NudYear.Value)
                        Assert.Contains("127.0.0.1,14330", main.SqlConnection1.ConnectionString)
                        ' Messages stays empty only if neither a message box nor the server dialog
                        ' appeared while starting.
                        Assert.Empty(s.Messages)
                        main.Close()
                    End Sub)
    End Sub

    <Fact>
    Public Sub StartAsksForTheServerUnlessTheIniListsExactlyOne()
        ' The program reads CFG_MULTISERVER.INI from the working directory, so the test moves to
        ' an empty temporary folder. Finally restores it, because Session.ConnectionString and
        ' later tests need the shipped file.
        Dim shipped = Environment.CurrentDirectory
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)).FullName
        Try
            Environment.CurrentDirectory = folder
            Session.Run(Sub(s)
                            Dim main = s.Start()
                            ' With no INI file the server dialog opens, and Session.Answer records
                            ' its LblMessage text and presses OK.
                            Assert.Equal({"No server found in .\CFG_MULTISERVER.INI"}, s.Messages)
                            main.Close()
                        End Sub)
            ' Two sections force a choice, and picking BR1 must bring BR1's Description and Server
            ' entry rather than the first section's.
            File.WriteAllLines("CFG_MULTISERVER.INI", {"[HO]", "Description=Head office", "Server=127.0.0.1,14330", "[BR1]", "Description=Branch 1", "Server=127.0.0.1,14331", "Database=GL"})
            Session.Run(Sub(s)
                            s.ServerToPick = "BR1"
                            Dim main = s.Start()
                            Assert.Equal({"HO", "BR1"}, s.ServerChoices)
                            Assert.Equal("Branch 1", main.LblServer.Text)
                            Assert.Contains("127.0.0.1,14331", main.SqlConnection1.ConnectionString)
                            main.Close()
                        End Sub)
        Finally
            Environment.CurrentDirectory = shipped
        End Try
    End Sub

    <Fact>
    Public Sub LoadExcelFileOpensTheWorkbookUntilClosingQuitsExcel()
        Dim book = Session.NewWorkbook
        Dim written = File.GetLastWriteTimeUtc(book)
        ' The sleep puts more than a second between creating the workbook and any later save, so a
        ' save shows up as a newer write time.
        Threading.Thread.Sleep(1100)
        Session.Run(Sub(s)
                        Dim main = s.Start(book)
                        Assert.Equal(book, main.TbxExcelPath.Text)
                        Assert.False(main.BtnLoad.Enabled)
                        Assert.Equal(written, File.GetLastWriteTimeUtc(book))
                        main.Close()
                    End Sub)
        ' Closing the main window is what saves the workbook.
        Assert.True(File.GetLastWriteTimeUtc(book) > written)
    End Sub

    <Fact>
    Public Sub AscSystemTakesTheMainWindowsPlaceUntilItCloses()
        Session.Run(Sub(s)
                        Dim main = s.Start()
                        main.BtnASC.PerformClick()
                        Dim asc = Application.OpenForms.OfType(Of Form2).Single
                        Assert.True(asc.Visible)
                        Assert.False(main.Visible)
                        asc.BtnClose.PerformClick()
                        Assert.True(main.Visible)
                        ' Closing the ASC screen shows the same default Form1 again, not a new
                        ' one.
                        Assert.Same(main, Global.DALDATRA.My.MyProject.Forms.Form1)
                        Assert.Empty(Application.OpenForms.OfType(Of Form2))
                        main.Close()
                    End Sub)
    End Sub

    <Fact>
    Public Sub AFailingStepShowsItsErrorAndTheProgramGoesOn()
        Session.Run(Sub(s)
                        Dim main = s.Start()
                        ' Process Scrap without an open workbook shows its error in a message box,
                        ' while the window stays up and the cursor returns to default.
                        main.BtnProcessScrap.PerformClick()
                        Assert.Equal({"No workbook is open."}, s.Messages)
                        Assert.True(main.Visible)
                        Assert.Equal(Cursors.Default, main.Cursor)
                        main.Close()
                    End Sub)
    End Sub

End Class
