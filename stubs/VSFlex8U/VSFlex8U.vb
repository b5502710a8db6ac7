' Stands in for the VSFlexGrid 8 type library (VSFlex8U) enums, and for the VB6 common-controls
' types the forms name (AxComctlLib toolbar event, ComCtl3.Bands). Only the members the code uses.
Namespace VSFlex8U
    Public Enum AlignmentSettings
        flexAlignLeftCenter
        flexAlignGeneral ' numbers right, text left
    End Enum
    Public Enum MergeSettings
        flexMergeNever
        flexMergeFree ' equal neighbouring cells of a MergeCol column show as one
    End Enum
    Public Enum ShowSelSettings
        flexHighlightAlways
        flexHighlightNever
    End Enum
    Public Enum SelModeSettings
        flexSelectionFree
        flexSelectionByRow
    End Enum
End Namespace

Namespace AxComctlLib
    Public Class IToolbarEvents_ButtonClickEvent
        Public button As Object ' the clicked button: Key, Tag, Caption
    End Class
End Namespace

Namespace ComCtl3
    Public Class Bands
    End Class
End Namespace
