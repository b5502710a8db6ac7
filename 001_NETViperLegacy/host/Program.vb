''' <summary>
''' The product's main program in miniature: opens the panel window for the operator and the panel
''' account whose GUIDs are on the command line, and runs until the window closes.
''' </summary>
Module Program
    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            MsgBox("RAMVMain <operator GUID> <panel GUID>")
            Return 1
        End If
        Return New NET_ViperLegacy.clsPanelView().Display(args(0), args(1))
    End Function
End Module
