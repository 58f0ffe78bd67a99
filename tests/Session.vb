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
