' Stands in for a panel's PIF object (the class PanelTypes.PifDefinition names): a plain text data
' file. Lines: "PanelType=n", "PanelName=text", "Passcode=text", and "param,index,item=value";
' blank lines and lines starting with ";" are skipped.
Imports System.IO

Public Class clsPifFile
    Implements IPifDef
    Private mValues As New SortedDictionary(Of Tuple(Of Integer, Integer, Integer), String)
    Private mFile As String = ""

    Public Property PanelType As Integer Implements IPifDef.PanelType
    Public Property PanelName As String = "" Implements IPifDef.PanelName
    Public ReadOnly Property Passcode As String = "" Implements IPifDef.Passcode

    Public ReadOnly Property Datfile As String Implements IPifDef.Datfile
        Get
            Return mFile
        End Get
    End Property

    ''' <summary>Returns 0, or the error number (53 when the file is missing).</summary>
    Public Function LoadPIF(FileName As String) As Integer Implements IPifDef.LoadPIF
        Try
            If Not File.Exists(FileName) Then Return 53
            mValues.Clear()
            For Each s In File.ReadAllLines(FileName)
                Dim i = s.IndexOf("=")
                If i < 1 OrElse s.StartsWith(";") Then Continue For
                Dim k = s.Substring(0, i).Trim(), v = s.Substring(i + 1)
                Select Case k
                    Case "PanelType" : PanelType = CInt(v)
                    Case "PanelName" : PanelName = v
                    Case "Passcode" : _Passcode = v
                    Case Else
                        Dim a = k.Split(","c)
                        mValues(Tuple.Create(CInt(a(0)), CInt(a(1)), CInt(a(2)))) = v
                End Select
            Next
            mFile = FileName
            Return 0
        Catch
            Return Err.Number
        End Try
    End Function

    Public Function SavePIF(FileName As String) As Integer Implements IPifDef.SavePIF
        Try
            Dim lines As New List(Of String) From {"PanelType=" & PanelType, "PanelName=" & PanelName, "Passcode=" & Passcode}
            For Each kv In mValues
                lines.Add(kv.Key.Item1 & "," & kv.Key.Item2 & "," & kv.Key.Item3 & "=" & kv.Value)
            Next
            File.WriteAllLines(FileName, lines)
            mFile = FileName
            Return 0
        Catch
            Return Err.Number
        End Try
    End Function

    ''' <summary>
    ''' An unset value reads as "". Index 0 with no value of its own reads the parameter's indexed
    ''' values 1..n as a String array (element 0 = index 1), e.g. the account numbers per area.
    ''' </summary>
    Public Function GetParam(Param As Integer, Index As Integer, Item As Integer, ByRef Value As Object) As Integer Implements IPifDef.GetParam
        Dim v As String = Nothing
        If mValues.TryGetValue(Tuple.Create(Param, Index, Item), v) Then
            Value = v
            Return 0
        End If
        Value = ""
        If Index <> 0 Then Return 0
        Dim n = 0
        For Each k In mValues.Keys
            If k.Item1 = Param AndAlso k.Item3 = Item AndAlso k.Item2 > n Then n = k.Item2
        Next
        If n = 0 Then Return 0
        Dim a(n - 1) As String
        For i = 1 To n
            mValues.TryGetValue(Tuple.Create(Param, i, Item), a(i - 1))
            If a(i - 1) Is Nothing Then a(i - 1) = ""
        Next
        Value = a
        Return 0
    End Function

    ''' <summary>An array given for index 0 sets indexes 1..n.</summary>
    Public Function SetParam(Param As Integer, Index As Integer, Item As Integer, Value As Object) As Integer Implements IPifDef.SetParam
        If Index = 0 AndAlso TypeOf Value Is Array Then
            For i = 0 To UBound(Value)
                SetParam(Param, i + 1, Item, Value(i))
            Next
        Else
            mValues(Tuple.Create(Param, Index, Item)) = If(Value Is Nothing, "", CStr(Value))
        End If
        Return 0
    End Function

    ' The check lists blank values, one page per parameter number.
    Private Function CheckPages() As List(Of Integer)
        CheckPages = New List(Of Integer)
        For Each k In mValues.Keys
            If Not CheckPages.Contains(k.Item1) Then CheckPages.Add(k.Item1)
        Next
    End Function

    Public ReadOnly Property PRSCheckCount As Short Implements IPifDef.PRSCheckCount
        Get
            Return CShort(CheckPages().Count)
        End Get
    End Property

    Public Function PRSCheck(PageNo As Short, Pages As Collection, Params As Collection, Items As Collection, Entries As Collection) As Integer Implements IPifDef.PRSCheck
        Dim p = CheckPages()(PageNo - 1)
        For Each kv In mValues
            If kv.Key.Item1 = p AndAlso Trim(kv.Value) = "" Then
                Pages.Add("Parameter " & p)
                Params.Add("Index " & kv.Key.Item2)
                Items.Add("Item " & kv.Key.Item3)
                Entries.Add(CStr(Pages.Count))
            End If
        Next
        Return 0
    End Function

    Public Sub Destroy() Implements IPifDef.Destroy
        mValues.Clear()
    End Sub
End Class
