Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports NET_ViperLegacy

''' <summary>
''' One installation for all tests: RPS\Setup in Mono's registry points at a temporary folder,
''' RPS.sys lies in the Windows directory (WINDIR), and the library starts up as its host starts
''' it. Message boxes are answered by a timer so that handlers run to their end.
''' </summary>
Module TestEnvironment
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "rpsvl" & System.Guid.NewGuid().ToString("N"))
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly SampleData As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "SampleData")
    Private bStarted As Boolean

    Public Sub Start()
        If bStarted Then Return
        bStarted = True
        ' A program's base folder ends with a separator, which the library relies on; xunit's has none.
        Dim oSetup As Object = GetType(AppDomain).GetProperty("SetupInformationNoCopy", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(AppDomain.CurrentDomain)
        oSetup.ApplicationBase &= Path.DirectorySeparatorChar
        Directory.CreateDirectory(Root)
        Environment.SetEnvironmentVariable("WINDIR", Root)
        File.WriteAllText(Path.Combine(Root, "RPS.sys"), "[Installation]" & vbCrLf & "Release=6.10" & vbCrLf & "Major=6" & vbCrLf & "Minor=10" & vbCrLf & "Build=1" & vbCrLf)
        Dim oKey As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\Ixdalin\RPS\Setup")
        oKey.SetValue("RPSPath", Root)
        oKey.SetValue("PIFDataDir", Path.Combine(Root, "Database"))
        oKey.SetValue("UserLocks", "2")
        oKey.SetValue("Icon", Path.Combine(SampleData, "RPS.ico"))
        Directory.CreateDirectory(Path.Combine(Root, "PegDefs"))
        File.Copy(Path.Combine(SampleData, "9412.peg"), Path.Combine(Root, "PegDefs", "9412.peg"))
        oKey.Close()
        Main()
        If InitApplicationVariables() <> 0 Then Throw New InvalidOperationException("start-up failed")
    End Sub

    ''' <summary>Runs the action, closing each message box it shows; returns their texts.</summary>
    Public Function Answering(ByVal action As Action, Optional ByVal answer As DialogResult = DialogResult.OK) As List(Of String)
        Messages.Clear()
        WhileShowing("MessageBoxForm", Sub(f)
                                           Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                           f.DialogResult = answer
                                       End Sub, action)
        Return New List(Of String)(Messages)
    End Function

    ''' <summary>Clicks the panel window's toolbar button whose Tag is sTag, through the window's own handler.</summary>
    Public Sub ClickTool(ByVal frm As frmPanelView, ByVal sTag As String)
        Dim item As ToolStripItem = frm.ToolBarDOTNET.Items.Cast(Of ToolStripItem).First(Function(i) CStr(i.Tag) = sTag)
        GetType(frmPanelView).GetMethod("ToolBarDOTNET_ButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {frm.ToolBarDOTNET, New ToolStripItemClickedEventArgs(item)})
        Application.DoEvents()
    End Sub

    ''' <summary>Runs the action, from a timer, on the first visible form of type T; returns the timer.</summary>
    Public Function WhenShown(Of T As Form)(ByVal action As Action(Of T)) As Timer
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms
                                     If TypeOf f Is T AndAlso f.Visible Then
                                         tmr.Stop()
                                         action(DirectCast(f, T))
                                         Exit For
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        Return tmr
    End Function

    ''' <summary>Runs the action, handing each modal window of type sForm it opens to answer.</summary>
    Public Sub WhileShowing(ByVal sForm As String, ByVal answer As Action(Of Form), ByVal action As Action)
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms
                                     If f.GetType().Name = sForm AndAlso f.DialogResult = DialogResult.None Then
                                         answer(f)
                                         Exit For
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        action()
        tmr.Stop()
    End Sub

    Public Function NewOperator(ByVal sName As String, ByVal iLevel As Short) As clsOperator
        Dim op As New clsOperator
        op.szUserName = sName
        op.iAuthorityLevel = iLevel
        op.bActive = True
        If op.Save() <> 0 Then Throw New InvalidOperationException("operator not saved")
        Dim loaded As New clsOperator
        loaded.szGUID = op.szGUID
        If loaded.Load() <> 0 Then Throw New InvalidOperationException("operator not loaded")
        Return loaded
    End Function

    ''' <summary>
    ''' Saves a new panel account of type 1 from a blank data file, and stores the sample data as
    ''' its data in the host's store (&lt;PIFDataDir&gt;\&lt;GUID&gt;.dat).
    ''' </summary>
    Public Function NewPanel(ByVal sName As String) As clsPanel
        File.WriteAllText(Path.Combine(gPIFDataDir, "blank.dat"), "")
        Dim pnl As New clsPanel
        pnl.sName = sName
        pnl.sCategory = "U"
        pnl.lPanelTypeID = 1
        pnl.PIFDEFSourceFile = "blank.dat"
        If pnl.Save() <> 0 Then Throw New InvalidOperationException("panel not saved")
        File.Copy(Path.Combine(SampleData, "Example.dat"), Path.Combine(gPIFDataDir, pnl.szGUID & ".dat"))
        Return pnl
    End Function

End Module
