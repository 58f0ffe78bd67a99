' Stand-in for Microsoft Excel's interop assembly (Microsoft.Office.Interop.Excel): there is no COM and no
' Excel here. It holds only the members that DALDATRA calls, and works on the real .xls file through NPOI.
' Quit writes each open workbook back to the file it was opened from, standing in for the user's Save in
' Excel, so that a run's result can be read after the program closes.
Imports System.Globalization
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

Public Enum XlWindowState
    xlMaximized = -4137
    xlMinimized = -4140
    xlNormal = -4143
End Enum

Public Enum XlMousePointer
    xlDefault = -4143
    xlWait = 2
End Enum

Public Enum XlSearchDirection
    xlNext = 1
    xlPrevious = 2
End Enum

Public Class Application
    Public Property Visible As Boolean
    Public Property WindowState As XlWindowState = XlWindowState.xlNormal
    Public Property Cursor As XlMousePointer = XlMousePointer.xlDefault
    Public ReadOnly Property Workbooks As New Workbooks

    ''' <summary>
    ''' The sheets of the active workbook, the one opened last.
    ''' </summary>
    Public ReadOnly Property Worksheets As Sheets
        Get
            If Workbooks.Count = 0 Then Throw New InvalidOperationException("No workbook is open.")
            Return New Sheets(Workbooks.Active.Book)
        End Get
    End Property

    Public Sub Quit()
        Workbooks.SaveAndClose()
    End Sub
End Class

Public Class ApplicationClass
    Inherits Application
End Class

Public Class Workbooks
    Private ReadOnly Books As New List(Of Workbook)

    Public Function Open(ByVal Filename As String) As Workbook
        Dim book As New Workbook(Filename)
        Books.Add(book)
        Return book
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return Books.Count
        End Get
    End Property

    Friend ReadOnly Property Active As Workbook
        Get
            Return Books(Books.Count - 1)
        End Get
    End Property

    Friend Sub SaveAndClose()
        For Each book In Books
            Using stream = File.Create(book.Path)
                book.Book.Write(stream)
            End Using
        Next
        Books.Clear()
    End Sub
End Class

Public Class Workbook
    Friend ReadOnly Path As String
    Friend ReadOnly Book As IWorkbook

    Friend Sub New(ByVal Path As String)
        Me.Path = Path
        Using stream = File.OpenRead(Path)
            Book = New HSSFWorkbook(stream)
        End Using
    End Sub
End Class

Public Class Sheets
    Private ReadOnly Book As IWorkbook

    Friend Sub New(ByVal Book As IWorkbook)
        Me.Book = Book
    End Sub

    ''' <summary>
    ''' A sheet by its 1-based position or by its name.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
        Get
            Dim sheet As ISheet = If(TypeOf Index Is String, Book.GetSheet(CStr(Index)), Book.GetSheetAt(CInt(Index) - 1))
            If sheet Is Nothing Then Throw New ArgumentException("The workbook has no sheet " & CStr(Index) & ".")
            Return New Worksheet(sheet)
        End Get
    End Property
End Class

Public Class Worksheet
    Private ReadOnly Sheet As ISheet
    Public Property DisplayPageBreaks As Boolean

    Friend Sub New(ByVal Sheet As ISheet)
        Me.Sheet = Sheet
    End Sub

    Public Sub [Select](Optional ByVal Replace As Object = Nothing)
        Dim index = Sheet.Workbook.GetSheetIndex(Sheet)
        Sheet.Workbook.SetActiveSheet(index)
        Sheet.Workbook.SetSelectedTab(index)
    End Sub

    Public ReadOnly Property Cells As Range
        Get
            Return New Range(Sheet, New CellRangeAddress(0, SpreadsheetVersion.EXCEL97.LastRowIndex, 0, SpreadsheetVersion.EXCEL97.LastColumnIndex))
        End Get
    End Property

    ''' <summary>
    ''' A cell or an area such as "A3" or "E27:N31"; with Cell2, the area that spans both.
    ''' </summary>
    Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
        Get
            Dim area = CellRangeAddress.ValueOf(CStr(Cell1))
            If Cell2 IsNot Nothing Then
                Dim other = CellRangeAddress.ValueOf(CStr(Cell2))
                area = New CellRangeAddress(Math.Min(area.FirstRow, other.FirstRow), Math.Max(area.LastRow, other.LastRow),
                                            Math.Min(area.FirstColumn, other.FirstColumn), Math.Max(area.LastColumn, other.LastColumn))
            End If
            Return New Range(Sheet, area)
        End Get
    End Property

    Public Sub Calculate()
        Sheet.Workbook.GetCreationHelper().CreateFormulaEvaluator().EvaluateAll()
    End Sub
End Class

Public Class Range
    Private ReadOnly Sheet As ISheet
    Private ReadOnly Area As CellRangeAddress

    Friend Sub New(ByVal Sheet As ISheet, ByVal Area As CellRangeAddress)
        Me.Sheet = Sheet
        Me.Area = Area
    End Sub

    Public ReadOnly Property Row As Integer
        Get
            Return Area.FirstRow + 1
        End Get
    End Property

    ''' <summary>
    ''' Reads the top-left cell; a value set goes into every cell of the range, stored as Excel stores
    ''' typed input: numbers as numbers, "" as a blank cell, "'text" as text without the apostrophe and
    ''' "=..." as a formula.
    ''' </summary>
    Public Property Value As Object
        Get
            Dim cell = Sheet.GetRow(Area.FirstRow)?.GetCell(Area.FirstColumn)
            If cell Is Nothing Then Return Nothing
            Select Case If(cell.CellType = CellType.Formula, cell.CachedFormulaResultType, cell.CellType)
                Case CellType.Numeric
                    Return cell.NumericCellValue
                Case CellType.String
                    Return cell.StringCellValue
                Case CellType.Boolean
                    Return cell.BooleanCellValue
            End Select
            Return Nothing
        End Get
        Set(ByVal value As Object)
            For r = Area.FirstRow To Area.LastRow
                For c = Area.FirstColumn To Area.LastColumn
                    Store(CellAt(r, c), value)
                Next
            Next
        End Set
    End Property

    Public Sub ClearContents()
        For Each cell In Existing()
            cell.SetBlank()
        Next
    End Sub

    ''' <summary>
    ''' The first cell of the range, row by row, whose text holds What; Nothing where none does.
    ''' </summary>
    Public Function Find(ByVal What As Object, Optional ByVal After As Object = Nothing, Optional ByVal LookIn As Object = Nothing, Optional ByVal LookAt As Object = Nothing, Optional ByVal SearchOrder As Object = Nothing, Optional ByVal SearchDirection As XlSearchDirection = XlSearchDirection.xlNext, Optional ByVal MatchCase As Object = Nothing, Optional ByVal MatchByte As Object = Nothing, Optional ByVal SearchFormat As Object = Nothing) As Range
        Dim formatter As New DataFormatter
        Dim found = Existing().FirstOrDefault(Function(cell) formatter.FormatCellValue(cell).IndexOf(CStr(What), StringComparison.OrdinalIgnoreCase) >= 0)
        Return If(found Is Nothing, Nothing, New Range(Sheet, New CellRangeAddress(found.RowIndex, found.RowIndex, found.ColumnIndex, found.ColumnIndex)))
    End Function

    ''' <summary>
    ''' Writes the records from the current one to the end, from the range's top-left cell down, one row a
    ''' record, and returns their count.
    ''' </summary>
    Public Function CopyFromRecordset(ByVal Data As Object, Optional ByVal MaxRows As Object = Nothing, Optional ByVal MaxColumns As Object = Nothing) As Integer
        Dim records As ADODB.Recordset = Data
        Dim count As Integer
        Do Until records.EOF
            For c = 0 To records.Fields.Count - 1
                Dim item = records.Fields(c).Value
                Dim cell = CellAt(Area.FirstRow + count, Area.FirstColumn + c)
                If TypeOf item Is String AndAlso CStr(item) <> "" Then cell.SetCellValue(CStr(item)) Else Store(cell, item)
            Next
            count += 1
            records.MoveNext()
        Loop
        Return count
    End Function

    ''' <summary>
    ''' The cells of the range that the sheet holds, row by row.
    ''' </summary>
    Private Iterator Function Existing() As IEnumerable(Of ICell)
        For r = Area.FirstRow To Math.Min(Area.LastRow, Sheet.LastRowNum)
            Dim line = Sheet.GetRow(r)
            If line Is Nothing Then Continue For
            For Each cell In line.Cells
                If cell.ColumnIndex >= Area.FirstColumn AndAlso cell.ColumnIndex <= Area.LastColumn Then Yield cell
            Next
        Next
    End Function

    Private Function CellAt(ByVal r As Integer, ByVal c As Integer) As ICell
        Dim line = If(Sheet.GetRow(r), Sheet.CreateRow(r))
        Return If(line.GetCell(c), line.CreateCell(c))
    End Function

    Private Shared Sub Store(ByVal cell As ICell, ByVal value As Object)
        Dim number As Double
        If value Is Nothing OrElse IsDBNull(value) OrElse "".Equals(value) Then
            cell.SetBlank()
        ElseIf TypeOf value Is String Then
            Dim text = CStr(value)
            If text.StartsWith("'") Then
                cell.SetCellValue(text.Substring(1))
            ElseIf text.StartsWith("=") Then
                cell.SetCellFormula(text.Substring(1))
            ElseIf Double.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, number) Then
                cell.SetCellValue(number)
            Else
                cell.SetCellValue(text)
            End If
        ElseIf TypeOf value Is Boolean Then
            cell.SetCellValue(CBool(value))
        ElseIf IsNumeric(value) Then
            cell.SetCellValue(Convert.ToDouble(value))
        Else
            cell.SetCellValue(value.ToString)
        End If
    End Sub
End Class
