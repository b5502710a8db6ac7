' Stands in for DAO, the Jet database engine's object library (Microsoft DAO 3.6), with the
' members the library calls: DBEngine, Database, Recordset, Fields, Field and the enums used.
' The database is a SQLite file (Mono.Data.Sqlite). A recordset loads its rows into memory and
' writes AddNew/Edit/Update/Delete back to its first table by rowid. Errors keep Jet's numbers.
Option Strict Off
Option Explicit On

Imports System.Linq
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public Enum RecordsetTypeEnum
    dbOpenDynaset = 2
End Enum

Public Enum RecordsetOptionEnum
    dbReadOnly = 4
End Enum

Public Enum DataTypeEnum
    dbBoolean = 1
    dbByte = 2
    dbInteger = 3
    dbLong = 4
    dbDate = 8
    dbText = 10
    dbMemo = 12
End Enum

Public Class LanguageConstants
    Public Const dbLangGeneral As String = ";LANGID=0x0409;CP=1252;COUNTRY=0"
End Class

Public Class DBEngine
    Public Function OpenDatabase(ByVal Name As String, Optional ByVal Exclusive As Boolean = False, Optional ByVal [ReadOnly] As Boolean = False) As Database
        If Not IO.File.Exists(Name) Then Err.Raise(3024, "DAO", "Could not find file '" & Name & "'.")
        Return New Database(Name, [ReadOnly])
    End Function

    ''' <summary>Makes a new, empty database file.</summary>
    Public Function CreateDatabase(ByVal Name As String, ByVal Locale As String) As Database
        If IO.File.Exists(Name) Then Err.Raise(3204, "DAO", "Database already exists.")
        Return New Database(Name, False)
    End Function
End Class

Public Class Database
    Private Cn As SqliteConnection
    Private [ReadOnly] As Boolean
    Public RecordsAffected As Integer

    Friend Sub New(ByVal Name As String, ByVal bReadOnly As Boolean)
        ' SQLite opens the file itself, so it gets the path as .NET resolves it.
        Cn = New SqliteConnection("Data Source=" & IO.Path.GetFullPath(Name))
        Cn.Open()
        [ReadOnly] = bReadOnly
    End Sub

    ''' <summary>Name is a table name or a SELECT statement; every recordset is a dynaset.</summary>
    Public Function OpenRecordset(ByVal Name As String, Optional ByVal Type As RecordsetTypeEnum = RecordsetTypeEnum.dbOpenDynaset, Optional ByVal Options As RecordsetOptionEnum = 0) As Recordset
        Return New Recordset(Me, Name, [ReadOnly] Or (Options And RecordsetOptionEnum.dbReadOnly) <> 0)
    End Function

    Public Sub Execute(ByVal Query As String, Optional ByVal Options As Integer = 0)
        If [ReadOnly] Then Err.Raise(3027, "DAO", "Cannot update. Database or object is read-only.")
        ' Jet's "DELETE * FROM" is "DELETE FROM" in SQLite.
        Query = Regex.Replace(Query, "^\s*DELETE\s+\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
        RecordsAffected = Run(Query)
        Dim m As Match = Regex.Match(Query, "^\s*(INSERT\s+INTO|UPDATE)\s+\[?(\w+)", RegexOptions.IgnoreCase)
        If m.Success Then FixDates(m.Groups(2).Value)
    End Sub

    Public Sub Close()
        Cn.Close()
    End Sub

    ' Jet turns text written into a Date column into a date (an empty text into Null). Text the
    ' SQL left in such a column is converted the same way, so it reads and sorts as a date.
    Private Sub FixDates(ByVal Table As String)
        Dim cols As New List(Of String), rows As New List(Of Object())
        Using c As SqliteCommand = Cmd("PRAGMA table_info([" & Table & "])"), r As SqliteDataReader = c.ExecuteReader()
            While r.Read()
                If r.GetString(2).ToUpper() = "DATETIME" Then cols.Add(r.GetString(1))
            End While
        End Using
        For Each c As String In cols
            rows.Clear()
            Using q As SqliteCommand = Cmd("SELECT rowid, [" & c & "] FROM [" & Table & "] WHERE typeof([" & c & "]) = 'text' AND [" & c & "] NOT GLOB '[0-9][0-9][0-9][0-9]-[0-9][0-9]-[0-9][0-9]*'"), r As SqliteDataReader = q.ExecuteReader()
                While r.Read()
                    rows.Add(New Object() {r.GetValue(0), r.GetString(1)})
                End While
            End Using
            For Each x As Object() In rows
                Run("UPDATE [" & Table & "] SET [" & c & "] = @p0 WHERE rowid = @p1", If(x(1) = "", DBNull.Value, CDate(x(1))), x(0))
            Next
        Next
    End Sub

    Friend Function Cmd(ByVal Sql As String, ByVal ParamArray Values() As Object) As SqliteCommand
        Cmd = Cn.CreateCommand()
        Cmd.CommandText = Sql
        For i As Integer = 0 To Values.Length - 1
            Cmd.Parameters.Add(New SqliteParameter("@p" & i, Values(i)))
        Next
    End Function

    Friend Function Run(ByVal Sql As String, ByVal ParamArray Values() As Object) As Integer
        Using c As SqliteCommand = Cmd(Sql, Values)
            Return c.ExecuteNonQuery()
        End Using
    End Function

    Friend Function Scalar(ByVal Sql As String, ByVal ParamArray Values() As Object) As Object
        Using c As SqliteCommand = Cmd(Sql, Values)
            Return c.ExecuteScalar()
        End Using
    End Function
End Class

Public Class Recordset
    Private Db As Database
    Private Table As String
    Private [ReadOnly] As Boolean
    Private Rows As New List(Of Object()) ' field values, then the rowid of Table
    Private Pos As Integer
    Friend Buf As Object() ' the record being added or edited
    Private Adding As Boolean
    Public ReadOnly Fields As New Fields()
    Public NoMatch As Boolean

    Friend Sub New(ByVal d As Database, ByVal Source As String, ByVal bReadOnly As Boolean)
        Db = d
        [ReadOnly] = bReadOnly
        If Not Source.Contains(" ") Then Source = "SELECT * FROM [" & Source & "]"
        Table = Regex.Match(Source, "\bFROM\s+\[?(\w+)", RegexOptions.IgnoreCase).Groups(1).Value
        Source = Regex.Replace(Source, "^\s*SELECT\s", "SELECT [" & Table & "].rowid, ", RegexOptions.IgnoreCase)
        Using c As SqliteCommand = Db.Cmd(Source), r As SqliteDataReader = c.ExecuteReader()
            Dim st As DataTable = r.GetSchemaTable()
            Dim names As New List(Of String)
            For i As Integer = 1 To r.FieldCount - 1
                names.Add(r.GetName(i).ToUpper())
            Next
            For i As Integer = 1 To r.FieldCount - 1
                Dim t As String = st.Rows(i)("BaseTableName").ToString()
                ' Jet names a column that two joined tables share "Table.Column".
                Dim n As String = r.GetName(i)
                If names.FindAll(Function(x) x = n.ToUpper()).Count > 1 Then n = t & "." & n
                Fields.List.Add(New Field(Me, i - 1, n, st.Rows(i)("BaseColumnName").ToString(), r.GetDataTypeName(i)))
            Next
            While r.Read()
                Dim v(Fields.Count) As Object
                For i As Integer = 0 To Fields.Count - 1
                    v(i) = Fields(i).Read(r, i + 1)
                Next
                v(Fields.Count) = r.GetValue(0)
                Rows.Add(v)
            End While
        End Using
    End Sub

    Public ReadOnly Property RecordCount As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    Public ReadOnly Property EOF As Boolean
        Get
            Return Pos >= Rows.Count
        End Get
    End Property

    Friend Function Current() As Object()
        If Pos < 0 Or Pos >= Rows.Count Then Err.Raise(3021, "DAO", "No current record.")
        Return Rows(Pos)
    End Function

    Private Sub MoveTo(ByVal i As Integer)
        If Rows.Count = 0 Or i > Rows.Count Then Err.Raise(3021, "DAO", "No current record.")
        Pos = i
        Buf = Nothing
    End Sub

    Public Sub MoveFirst()
        MoveTo(0)
    End Sub

    Public Sub MoveLast()
        MoveTo(Rows.Count - 1)
    End Sub

    ' After Delete the position stands before the next record; with no record left, MoveNext
    ' reaches EOF.
    Public Sub MoveNext()
        If EOF Then Err.Raise(3021, "DAO", "No current record.")
        Pos += 1
        Buf = Nothing
    End Sub

    ''' <summary>Criteria is a Jet WHERE clause over the field names, tested on each loaded row.</summary>
    Public Sub FindFirst(ByVal Criteria As String)
        Dim sel As String = String.Join(", ", Fields.List.Select(Function(f, i) "@p" & i & " COLLATE NOCASE AS [" & f.Name & "]"))
        Using c As SqliteCommand = Db.Cmd("SELECT 1 FROM (SELECT " & sel & ") WHERE " & Criteria, New Object(Fields.Count - 1) {})
            For r As Integer = 0 To Rows.Count - 1
                For i As Integer = 0 To Fields.Count - 1
                    c.Parameters(i).Value = Rows(r)(i)
                Next
                If c.ExecuteScalar() IsNot Nothing Then
                    MoveTo(r)
                    NoMatch = False
                    Exit Sub
                End If
            Next
        End Using
        NoMatch = True
    End Sub

    Private Sub CheckUpdatable()
        If [ReadOnly] Then Err.Raise(3027, "DAO", "Cannot update. Database or object is read-only.")
    End Sub

    Public Sub AddNew()
        CheckUpdatable()
        Buf = Enumerable.Repeat(Of Object)(DBNull.Value, Fields.Count + 1).ToArray()
        Adding = True
    End Sub

    Public Sub Edit()
        CheckUpdatable()
        Dim row As Object() = Current()
        If Db.Scalar("SELECT 1 FROM [" & Table & "] WHERE rowid = @p0", row(Fields.Count)) Is Nothing Then Err.Raise(3167, "DAO", "Record is deleted.")
        Buf = row.Clone()
        Adding = False
    End Sub

    ''' <summary>Writes the fields set since AddNew or Edit.</summary>
    Public Sub Update()
        If Buf Is Nothing Then Err.Raise(3020, "DAO", "Update or CancelUpdate without AddNew or Edit.")
        Dim cols As New List(Of String), vals As New List(Of Object)
        For Each f As Field In Fields.List
            If f.Changed Then
                cols.Add("[" & f.Column & "]")
                vals.Add(Buf(f.Index))
                f.Changed = False
            End If
        Next
        If Adding Then
            Db.Run("INSERT INTO [" & Table & "] (" & String.Join(", ", cols) & ") VALUES (" & String.Join(", ", cols.Select(Function(c, i) "@p" & i)) & ")", vals.ToArray())
            Buf(Fields.Count) = Db.Scalar("SELECT last_insert_rowid()")
            Rows.Add(Buf)
        ElseIf cols.Count > 0 Then
            vals.Add(Buf(Fields.Count))
            If Db.Run("UPDATE [" & Table & "] SET " & String.Join(", ", cols.Select(Function(c, i) c & " = @p" & i)) & " WHERE rowid = @p" & cols.Count, vals.ToArray()) = 0 Then Err.Raise(3167, "DAO", "Record is deleted.")
            Rows(Pos) = Buf
        End If
        Buf = Nothing
    End Sub

    ''' <summary>Deletes the current record; the next MoveNext goes to the record after it.</summary>
    Public Sub Delete()
        CheckUpdatable()
        Db.Run("DELETE FROM [" & Table & "] WHERE rowid = @p0", Current()(Fields.Count))
        Rows.RemoveAt(Pos)
        Pos -= 1
    End Sub

    Public Sub Close()
        Rows = Nothing
    End Sub
End Class

Public Class Fields
    Friend List As New List(Of Field)

    ''' <summary>Index is a field name (any case) or a position from 0.</summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As Field
        Get
            If TypeOf Index Is String Then
                Item = List.Find(Function(f) String.Compare(f.Name, Index, True) = 0)
                If Item Is Nothing Then Err.Raise(3265, "DAO", "Item not found in this collection.")
            Else
                Item = List(Index)
            End If
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return List.Count
        End Get
    End Property
End Class

Public Class Field
    Private Rs As Recordset
    Friend Index As Integer
    Friend Column As String
    Friend Changed As Boolean
    Public ReadOnly Name As String
    Public ReadOnly Type As DataTypeEnum
    Public ReadOnly Size As Integer

    ''' <summary>Decl is the column's declared SQL type; TEXT(n) gives a text field of size n.</summary>
    Friend Sub New(ByVal r As Recordset, ByVal i As Integer, ByVal n As String, ByVal col As String, ByVal Decl As String)
        Rs = r
        Index = i
        Name = n
        Column = col
        Select Case Split(Decl.ToUpper(), "(")(0)
            Case "BIT" : Type = DataTypeEnum.dbBoolean
            Case "SMALLINT" : Type = DataTypeEnum.dbInteger
            Case "INTEGER" : Type = DataTypeEnum.dbLong
            Case "DATETIME" : Type = DataTypeEnum.dbDate
            Case "MEMO" : Type = DataTypeEnum.dbMemo
            Case "TEXT" : Type = DataTypeEnum.dbText
        End Select
        Dim m As Match = Regex.Match(Decl, "\((\d+)\)")
        Size = If(m.Success, CInt(m.Groups(1).Value), If(Type = DataTypeEnum.dbText, 255, 0))
    End Sub

    ' The value as this field's .NET type: Boolean, Short, Integer, Date or String; Null is DBNull,
    ' except in a Yes/No field, which Jet keeps False.
    Private Function Cast(ByVal v As Object) As Object
        If v Is Nothing OrElse IsDBNull(v) Then Return If(Type = DataTypeEnum.dbBoolean, CObj(False), DBNull.Value)
        Select Case Type
            Case DataTypeEnum.dbBoolean : Return CBool(v)
            Case DataTypeEnum.dbInteger : Return CShort(v)
            Case DataTypeEnum.dbLong : Return CInt(v)
            Case DataTypeEnum.dbDate : Return If(v.Equals(""), DBNull.Value, CDate(v))
            Case DataTypeEnum.dbText, DataTypeEnum.dbMemo : Return CStr(v)
        End Select
        Return v
    End Function

    Friend Function Read(ByVal r As SqliteDataReader, ByVal i As Integer) As Object
        Return Cast(If(r.IsDBNull(i), Nothing, r.GetValue(i)))
    End Function

    Public Property Value As Object
        Get
            If Rs.Buf IsNot Nothing Then Return Rs.Buf(Index)
            Return Rs.Current()(Index)
        End Get
        Set(ByVal v As Object)
            If Rs.Buf Is Nothing Then Err.Raise(3020, "DAO", "Update or CancelUpdate without AddNew or Edit.")
            Try
                v = Cast(v)
            Catch
                Err.Raise(3421, "DAO", "Data type conversion error.")
            End Try
            If Type = DataTypeEnum.dbText AndAlso Not IsDBNull(v) AndAlso Len(v) > Size Then Err.Raise(3163, "DAO", "The field is too small to accept the amount of data you attempted to add.")
            Rs.Buf(Index) = v
            Changed = True
        End Set
    End Property
End Class
