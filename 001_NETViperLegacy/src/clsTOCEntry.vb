''' <summary>
''' Plain record of a key, an integer offset and an item number.
''' </summary>
Class clsTOCEntry
	Public Key As String
	Public Offset As Integer
	Public ItemNo As Short
End Class
