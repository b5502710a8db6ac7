' Stands in for the report server NET_RPSReport.clsReporter (ProgId RPSReport.clsReporter), which
' frmPRSCheck makes by ProgId and frmCompare loads from <AppBase>\NET_RPSReport.dll. It lays out the
' check report from table tblPRSCheck (in <PIFDataDir>\RPS.db, HKLM\SOFTWARE\Ixdalin\RPS\Setup) or
' the compare report from the caller's grid as text, and hands it to the callback window
' (ShowReport(title, text)). There is no printer here.
Imports System.Runtime.InteropServices
Imports NET_RpsTLB

<ProgId("RPSReport.clsReporter")>
Public Class clsReporter
    Implements IReports
    Private mCallBack As Object

    Public Property PanelGUID As String = "" Implements IReports.PanelGUID

    Public Sub CallBack(CallBackObj As Object) Implements IReports.CallBack
        mCallBack = CallBackObj
    End Sub

    ''' <summary>Returns 0, or the error number.</summary>
    Public Function StartPRSCheckReport(PanelName As String) As Integer Implements IReports.StartPRSCheckReport
        Try
            Dim sDir = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Ixdalin\RPS\Setup").GetValue("PIFDataDir", "c:\RPS\Database")
            Dim db = New DAO.DBEngine().OpenDatabase(sDir & "\RPS.db", False, True)
            Dim rs = db.OpenRecordset("SELECT * FROM tblPRSCheck ORDER BY ID")
            Dim rows As New List(Of String()) From {New String() {"Page", "Parameter", "Item", "Entry"}}
            Do While Not rs.EOF
                rows.Add({rs.Fields("Page").Value & "", rs.Fields("Parameter").Value & "", rs.Fields("Item").Value & "", rs.Fields("Entry").Value & ""})
                rs.MoveNext()
            Loop
            rs.Close()
            db.Close()
            Return Hand("PRS Check: " & PanelName, rows)
        Catch
            Return Err.Number
        End Try
    End Function

    ''' <summary>Every row of the grid, its header row first. Returns 0, or the error number.</summary>
    Public Function StartCompareReport(Grid As Object) As Integer Implements IReports.StartCompareReport
        Try
            Dim rows As New List(Of String())
            For r = 0 To Grid.Rows - 1
                Dim cells(Grid.Cols - 1) As String
                For c = 0 To Grid.Cols - 1
                    cells(c) = Grid.TextMatrix(r, c)
                Next
                rows.Add(cells)
            Next
            Return Hand("Compare", rows)
        Catch
            Return Err.Number
        End Try
    End Function

    ' Pads each column to its widest cell and shows the text in the callback window.
    Private Function Hand(sTitle As String, rows As List(Of String())) As Integer
        Dim w(rows(0).Length - 1) As Integer
        For Each row In rows
            For c = 0 To row.Length - 1
                w(c) = Math.Max(w(c), RTrim(row(c)).Length)
            Next
        Next
        Dim sb As New Text.StringBuilder(sTitle & vbCrLf & vbCrLf)
        For Each row In rows
            Dim sLine = ""
            For c = 0 To row.Length - 1
                sLine &= RTrim(row(c)).PadRight(w(c) + 2)
            Next
            sb.Append(sLine.TrimEnd() & vbCrLf)
        Next
        mCallBack.ShowReport(sTitle, sb.ToString())
        Return 0
    End Function
End Class
