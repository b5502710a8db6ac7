''' <summary>
''' Every body here is empty, so as written each getter and function returns its type's default:
''' 0 for numbers and enums, False for flags, Nothing for strings.
''' </summary>
Friend Class IScreenData
    '///////////////////////////////////////////////////

    ' This class should serve as a template that can be used
    'with the various data classes to "Bind" them
    'to the ScreenData form.

    '///////////////////////////////////////////////////

    'All list screen data classes must be able to provide this...
    Public ReadOnly Property ScreenTitleID() As modRemoteMan.eModes
        Get
        End Get
    End Property

    Public ReadOnly Property Cols() As Integer
        Get
        End Get
    End Property

    ''' <summary>
    ''' As the Default property, this is what indexing the object reads, so data(2) means
    ''' data.ColWidth(2); renaming it or dropping Default changes what such calls resolve to.
    ''' </summary>
    Default Public ReadOnly Property ColWidth(Col As Integer) As Integer
        Get
        End Get
    End Property

    Public ReadOnly Property ColHeading(Col As Integer) As String
        Get
        End Get
    End Property

    Public ReadOnly Property ColIsVisible(Col As Integer) As Boolean
        Get
        End Get
    End Property

    Public ReadOnly Property ColAlignment(Col As Integer) As VSFlex8U.AlignmentSettings
        Get
        End Get
    End Property

    'Make sure the user can request a new data row...
    Public Function cmdNew() As String
    End Function

    'Make sure that the user can open this record for a given GUID
    'Eg: if we are given a list of Agencies, then we need to be able
    'to open an Agency for a given GUID...
    Public Function cmdOpen(szGUID As String) As Integer
    End Function

    Public Function cmdReplace() As Integer
    End Function

    'View item
    Public Sub cmdView(ByRef fa As AxVSFlex8U.AxVSFlexGrid)
    End Sub

    'Delete criteria....
    Public Sub cmdDelete(ByRef fa As AxVSFlex8U.AxVSFlexGrid)
    End Sub

    ' Refresh
    Public Sub cmdRefresh(ByRef fa As AxVSFlex8U.AxVSFlexGrid)
    End Sub

    'Find
    Public Sub cmdFind()
    End Sub

    'Filter criteria...
    Public Sub cmdFilter()
    End Sub

    'Delete View
    Public Sub cmdDeleteView()
    End Sub

    'Does the user have a filter applied?
    Public Function IsFiltered() As Boolean
    End Function

    'The field definition for the list area. Also used for the clipboard operations involving this class
    Public ListStorage As Windows.Forms.Label 'will get set to 1 to 1 with what is on the screen

    'Action buttons for the screen...
    Public ActionButtons As Object

    'Does the screen have a filter applied to it?
    Public Filter_Renamed As String

    'Number of levels of hierarchy....used for alternating colors in the grid
    Public EditLevel As Short

    ''' <summary>
    ''' Like EditLevel, a Short starts at 0 until something assigns it.
    ''' </summary>
    Public ViewLevel As Short
End Class
