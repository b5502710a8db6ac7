' Stands in for Microsoft.VisualBasic.Compatibility.dll (Microsoft.VisualBasic.Compatibility.VB6),
' the members the library calls. VB6 is a module here, not a namespace, so both
' "Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6" (VB6.X is a member of the module) and
' "Imports VB6 = Microsoft.VisualBasic.Compatibility" (VB6.Format is promoted to the namespace) compile.
Public Module VB6
    ' 96 pixels per inch, 1440 twips per inch.
    Private Const TwipsPerPixel As Double = 15

    Public Function TwipsToPixelsX(ByVal X As Double) As Double
        Return X / TwipsPerPixel
    End Function

    Public Function TwipsToPixelsY(ByVal Y As Double) As Double
        Return Y / TwipsPerPixel
    End Function

    Public Function PixelsToTwipsX(ByVal X As Double) As Double
        Return X * TwipsPerPixel
    End Function

    Public Function PixelsToTwipsY(ByVal Y As Double) As Double
        Return Y * TwipsPerPixel
    End Function

    Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
        Return Strings.Format(Expression, Style)
    End Function

    Public Function GetItemString(ByVal LB As ListBox, ByVal Index As Integer) As String
        Return LB.GetItemText(LB.Items(Index))
    End Function

    Public Function CopyArray(ByVal SourceArray As Array) As Array
        Return CType(SourceArray.Clone(), Array)
    End Function

    ' Holds exactly MaxChars characters: shorter values are padded with spaces, longer ones cut.
    Public Class FixedLengthString
        Private m_Len As Integer
        Private m_Value As String

        Public Sub New(ByVal MaxChars As Integer)
            m_Len = MaxChars
            Value = ""
        End Sub

        Public Property Value() As String
            Get
                Return m_Value
            End Get
            Set(ByVal s As String)
                m_Value = Left(s & Space(m_Len), m_Len)
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return m_Value
        End Function
    End Class
End Module
