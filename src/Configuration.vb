Imports System.Data.SqlClient

''' <summary>
''' The database servers that CFG_MULTISERVER.INI lists, one section each with Description, Server,
''' Database, UserID and Password, and the one that is connected.
''' </summary>
Module Configuration

    Public CFDescription As String = ""
    Private CFConnString As String = ""

    ''' <summary>
    ''' Returns the names of the sections that name a server. Where there is exactly one, it is connected.
    ''' </summary>
    Public Function ConfigLoader(ByVal IniPath As String) As ArrayList
        Dim ServerList As New ArrayList
        For Each Section In ReadIni(IniPath)
            If Section.Value.ContainsKey("Server") Then ServerList.Add(Section.Key)
        Next
        If ServerList.Count = 1 Then SelectServer(IniPath, ServerList(0))
        Return ServerList
    End Function

    ''' <summary>
    ''' Connects the server of the named section.
    ''' </summary>
    Public Sub SelectServer(ByVal IniPath As String, ByVal ServerName As String)
        Dim Keys = ReadIni(IniPath)(ServerName)
        Dim Builder As New SqlConnectionStringBuilder
        Builder.DataSource = IniValue(Keys, "Server")
        Builder.InitialCatalog = IniValue(Keys, "Database")
        Builder.UserID = IniValue(Keys, "UserID")
        Builder.Password = IniValue(Keys, "Password")
        CFConnString = Builder.ConnectionString
        CFDescription = IniValue(Keys, "Description")
    End Sub

    Public Function GetSqlConnString() As String
        Return CFConnString
    End Function

    Private Function IniValue(ByVal Keys As Dictionary(Of String, String), ByVal Name As String) As String
        Return If(Keys.ContainsKey(Name), Keys(Name), "")
    End Function

    ''' <summary>
    ''' Reads each [section] and its Name=Value lines; lines starting with ; are comments. A missing file
    ''' gives no sections.
    ''' </summary>
    Private Function ReadIni(ByVal IniPath As String) As Dictionary(Of String, Dictionary(Of String, String))
        Dim Sections As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
        If Not IO.File.Exists(IniPath) Then Return Sections
        Dim Keys As Dictionary(Of String, String) = Nothing
        For Each Line In IO.File.ReadAllLines(IniPath)
            Line = Line.Trim
            If Line.StartsWith("[") AndAlso Line.EndsWith("]") Then
                Keys = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                Sections(Line.Substring(1, Line.Length - 2).Trim) = Keys
            ElseIf Keys IsNot Nothing AndAlso Not Line.StartsWith(";") AndAlso Line.Contains("=") Then
                Keys(Line.Substring(0, Line.IndexOf("=")).Trim) = Line.Substring(Line.IndexOf("=") + 1).Trim
            End If
        Next
        Return Sections
    End Function

End Module
