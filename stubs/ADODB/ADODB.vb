' Stand-in for the ADODB interop assembly (ActiveX Data Objects): there is no COM here. It holds only the
' members that ConvertToRecordset and TranslateType use, and those that the Excel stand-in reads, and keeps
' the records in memory.

Public Enum CursorLocationEnum
    adUseServer = 2
    adUseClient = 3
End Enum

Public Enum CursorTypeEnum
    adOpenUnspecified = -1
    adOpenStatic = 3
End Enum

Public Enum LockTypeEnum
    adLockUnspecified = -1
    adLockOptimistic = 3
End Enum

Public Enum FieldAttributeEnum
    adFldUnspecified = -1
    adFldIsNullable = &H20
End Enum

Public Enum DataTypeEnum
    adSmallInt = 2
    adInteger = 3
    adSingle = 4
    adDouble = 5
    adCurrency = 6
    adDate = 7
    adBoolean = 11
    adTinyInt = 16
    adUnsignedTinyInt = 17
    adUnsignedSmallInt = 18
    adUnsignedInt = 19
    adBigInt = 20
    adUnsignedBigInt = 21
    adChar = 129
    adVarChar = 200
End Enum

Public Class Recordset
    Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer
    Public ReadOnly Property Fields As Fields
    Friend ReadOnly Records As New List(Of Object())
    Friend Position As Integer

    Public Sub New()
        Fields = New Fields(Me)
    End Sub

    ''' <summary>
    ''' With no Source this opens an empty recordset of the appended fields, to be filled by AddNew.
    ''' </summary>
    Public Sub Open(Optional Source As Object = Nothing, Optional ActiveConnection As Object = Nothing, Optional CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional Options As Integer = -1)
        Records.Clear()
        Position = 0
    End Sub

    ''' <summary>
    ''' Adds an empty record and makes it the current one.
    ''' </summary>
    Public Sub AddNew(Optional FieldList As Object = Nothing, Optional Values As Object = Nothing)
        Records.Add(New Object(Fields.Count - 1) {})
        Position = Records.Count - 1
    End Sub

    Public ReadOnly Property EOF As Boolean
        Get
            Return Position >= Records.Count
        End Get
    End Property

    Public Sub MoveFirst()
        Position = 0
    End Sub

    Public Sub MoveNext()
        Position += 1
    End Sub
End Class

Public Class Fields
    Private ReadOnly Owner As Recordset
    Private ReadOnly List As New List(Of Field)

    Friend Sub New(ByVal Owner As Recordset)
        Me.Owner = Owner
    End Sub

    Public Sub Append(ByVal Name As String, ByVal Type As DataTypeEnum, Optional ByVal DefinedSize As Integer = 0, Optional ByVal Attrib As FieldAttributeEnum = FieldAttributeEnum.adFldUnspecified, Optional ByVal FieldValue As Object = Nothing)
        List.Add(New Field(Owner, List.Count, Name))
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return List.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Object) As Field
        Get
            Return List(CInt(Index))
        End Get
    End Property
End Class

Public Class Field
    Private ReadOnly Owner As Recordset
    Private ReadOnly Index As Integer
    Public ReadOnly Property Name As String

    Friend Sub New(ByVal Owner As Recordset, ByVal Index As Integer, ByVal Name As String)
        Me.Owner = Owner
        Me.Index = Index
        Me.Name = Name
    End Sub

    ''' <summary>
    ''' The field's value in the current record.
    ''' </summary>
    Public Property Value As Object
        Get
            Return Owner.Records(Owner.Position)(Index)
        End Get
        Set(ByVal value As Object)
            Owner.Records(Owner.Position)(Index) = value
        End Set
    End Property
End Class
