Imports System.Data.SqlClient
Imports System.IO
Imports System.Threading
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

''' <summary>
''' Runs a test as a user runs the program: on a UI thread of its own, so with its own default instances
''' (My.Forms), answering each dialog that the program opens: message boxes are read and closed, the file
''' dialog is given FileToOpen, SelectServerForm picks ServerToPick, and ASC_CHECK is read and closed.
''' </summary>
Public Class Session
    Public ReadOnly Messages As New List(Of String)
    Public FileToOpen As String
    Public ServerToPick As String
    Public ServerChoices As String()
    Public CheckTable As DataTable

    Public Shared Sub Run(ByVal test As Action(Of Session))
        Dim failure As Exception = Nothing
        Dim ui As New Thread(Sub()
                                 Dim s As New Session
                                 Dim timer As New System.Windows.Forms.Timer With {.Interval = 200}
                                 AddHandler timer.Tick, Sub() s.Answer()
                                 timer.Start()
                                 Try
                                     test(s)
                                 Catch ex As Exception
                                     failure = ex
                                 End Try
                                 timer.Dispose()
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        ui.Join()
        If failure IsNot Nothing Then Throw New Exception(failure.ToString)
    End Sub

    ''' <summary>
    ''' Starts the program's main window, the default instance of Form1, loads the workbook through Load
    ''' Excel File where one is given, and sets the period.
    ''' </summary>
    Public Function Start(Optional ByVal book As String = Nothing, Optional ByVal year As Integer = 2030, Optional ByVal month As Integer = 2) As Form1
        Dim main = Global.DALDATRA.My.MyProject.Forms.Form1
        main.Show()
        If book IsNot Nothing Then
            FileToOpen = book
            main.BtnLoad.PerformClick()
        End If
        main.NudYear.Value = year
        main.NudMonth.Value = month
        Return main
    End Function

    Private Sub Answer()
        For Each open As Form In Application.OpenForms.Cast(Of Form).ToList
            Dim kind = open.GetType.Name
            If kind = "MessageBoxForm" Then
                Messages.Add(open.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(open))
                open.DialogResult = DialogResult.OK
            ElseIf TypeOf open Is SelectServerForm Then
                Dim dialog = DirectCast(open, SelectServerForm)
                ServerChoices = dialog.LstServer.Items.Cast(Of String).ToArray
                Messages.Add(dialog.LblMessage.Text)
                If ServerToPick IsNot Nothing Then dialog.LstServer.SelectedItem = ServerToPick
                dialog.BtnOK.PerformClick()
            ElseIf TypeOf open Is ASC_CHECK Then
                CheckTable = DirectCast(open, ASC_CHECK).dt
                open.Close()
            ElseIf kind = "DialogForm" Then
                Dim controls = All(open).ToList
                controls.OfType(Of ComboBox).First(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = FileToOpen
                controls.OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
            End If
        Next
    End Sub

    Private Shared Function All(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(All(c)))
    End Function

    ''' <summary>
    ''' The connection string of the server in the shipped INI file.
    ''' </summary>
    Public Shared Function ConnectionString() As String
        Configuration.ConfigLoader("CFG_MULTISERVER.INI")
        Return Configuration.GetSqlConnString()
    End Function

    ''' <summary>
    ''' Runs SQL on the server, with the values as the parameters @p0, @p1 and so on.
    ''' </summary>
    Public Shared Sub Sql(ByVal text As String, ByVal ParamArray values() As Object)
        Using connection As New SqlConnection(ConnectionString()), command = connection.CreateCommand
            command.CommandText = text
            For i = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            connection.Open()
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Puts a small ledger of the year into the tables: a chart of levels 2 to 4 with journal items of
    ''' branches 0 and 1 in months 1 to 3, and revenue, cost, inventory and scrap rows of branches CSM and CSM1.
    ''' </summary>
    Public Shared Sub PutLedger(ByVal year As Integer)
        For Each a In {New Object() {"11", "CURRENT ASSETS", 2, ""}, New Object() {"111", "CASH", 3, ""}, New Object() {"1111", "CASH ON HAND", 4, "100001"},
                       New Object() {"1112", "BANK", 4, "100002"}, New Object() {"41", "SALES", 2, ""}, New Object() {"4111", "SALES LOCAL", 4, "400001"}, New Object() {"6111", "OTHER INCOME", 4, ""}}
            Sql("INSERT INTO GL_CHART (ACC_YEAR, ACC_NO, ACC_NAME_ENG, ACC_NAME_THA, ACC_LEVEL, ACC_TYPE, ASC_NO, OLD_NO) VALUES (@p0, @p1, @p2, @p2, @p3, '0', '0001', @p4)", year, a(0), a(1), a(2), a(3))
        Next
        For Each i In {New Object() {1, "0", "1111", 1, 100}, New Object() {2, "1", "1112", 1, 50}, New Object() {2, "1", "4111", 2, 150}, New Object() {3, "0", "1111", 2, 30}}
            Sql("INSERT INTO GL_JOURNAL_ITEM (BOOK_YEAR, BOOK_MONTH, BRANCH_CODE, ACC_NO, DEBIT_CREDIT, AMOUNT) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", year, i(0), i(1), i(2), i(3), i(4))
        Next
        For Each r In {New Object() {1, "CSM", "300000", "SALES", 10, 1000}, New Object() {2, "CSM", "300000", "SALES", 5, 600}, New Object() {2, "CSM1", "310000", "SCRAP SALES", 2, 80}}
            Sql("INSERT INTO GL_REVENUE (YEAR, MONTH, BRANCH, GR, AC_CODE, DESCRIPTION, WT, AMT) VALUES (@p0, @p1, @p2, 'R1', @p3, @p4, @p5, @p6)", year, r(0), r(1), r(2), r(3), r(4), r(5))
            Sql("INSERT INTO GL_CGS (YEAR, MONTH, BRANCH, GR, SGR, ACC_NO, DESCRIPTION, WT, AMT) VALUES (@p0, @p1, @p2, 'C1', 'S1', @p3, @p4, @p5, @p6)", year, r(0), r(1), r(2), r(3), r(4), r(5))
        Next
        Sql("INSERT INTO GL_INVENTORY (YEAR, MONTH, MAT_TYPE, MAT_ABV, IN_WT, OUT_WT, BAL_WT, AMOUNT) VALUES (@p0, 2, 'COIL & SHEETS', 'CR', 100, 40, 60, 1500)", year)
        Sql("INSERT INTO GL_INVENTORY (YEAR, MONTH, MAT_TYPE, MAT_ABV, IN_WT, OUT_WT, BAL_WT, AMOUNT) VALUES (@p0, 2, 'COIL & SHEETS', 'CR', 0, 0, 20, 500)", year)
        Sql("INSERT INTO GL_INVENTORY (YEAR, MONTH, MAT_TYPE, MAT_ABV, IN_WT, OUT_WT, BAL_WT, AMOUNT) VALUES (@p0, 2, 'CUT STEELS', 'GI', 10, 0, 10, 0)", year)
        Sql("INSERT INTO GL_SCRAP (YEAR, MONTH, BRANCH, IN_WT, OUT_WT) VALUES (@p0, 2, 'CSM1', 12.5, 4)", year)
        Sql("INSERT INTO GL_SCRAP (YEAR, MONTH, BRANCH, IN_WT, OUT_WT) VALUES (@p0, 2, 'CSM1', 0, 1)", year)
    End Sub

    ''' <summary>
    ''' A new workbook with the sheets that the program fills: 18 by position, each with the end marker in
    ''' A3, then the PFL, CGS, INVENTORY and SCRAP sheets by name.
    ''' </summary>
    Public Shared Function NewWorkbook() As String
        Dim book As New HSSFWorkbook
        For i = 1 To 18
            book.CreateSheet("S" & i).CreateRow(2).CreateCell(0).SetCellValue(Chr(26))
        Next
        For Each name In {"PFL (HO)", "PFL (BR1)", "PFL (BR2)", "PFL (BL1)", "PFL (BL2)", "CGS (HO)", "CGS (BR1)", "CGS (BR2)", "CGS (BL1)", "CGS (BL2)", "INVENTORY", "SCRAP"}
            book.CreateSheet(name)
        Next
        Dim path = IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString & ".xls")
        Using stream = File.Create(path)
            book.Write(stream)
        End Using
        Return path
    End Function

    ''' <summary>
    ''' The cell's number or text in the saved workbook, Nothing where it is empty.
    ''' </summary>
    Public Shared Function Cell(ByVal path As String, ByVal sheet As Object, ByVal reference As String) As Object
        Dim book As IWorkbook
        Using stream = File.OpenRead(path)
            book = New HSSFWorkbook(stream)
        End Using
        Dim where As New NPOI.SS.Util.CellReference(reference)
        Dim found = If(TypeOf sheet Is String, book.GetSheet(sheet), book.GetSheetAt(sheet - 1)).GetRow(where.Row)?.GetCell(where.Col)
        If found Is Nothing OrElse found.CellType = CellType.Blank Then Return Nothing
        If found.CellType = CellType.Numeric Then Return found.NumericCellValue
        Return found.StringCellValue
    End Function
End Class
