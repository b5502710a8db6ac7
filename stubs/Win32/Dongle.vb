' Stands in for the hardware-key drivers SP32W.DLL and sx32w.dll (modDongle.vb). No key is
' attached here, so each call that needs the key fails as the drivers report a missing key.
Public Module SP32W

    ' 0: the driver found no key to open.
    Public Function OPEN_SENT() As Short
        Return 0
    End Function

    Public Function CLOSE_SENT() As Short
        Return 0
    End Function

    ' No key answers, so the result is 0.
    Public Function SSQUERY(ByVal querystr As String, ByVal querylen As Short) As Short
        Return 0
    End Function

End Module

Public Module SX32W
    Private Const SP_SUCCESS As Short = 0
    Private Const SP_UNIT_NOT_FOUND As Short = 3

    ' Formatting and initialising only set up the packet in memory.
    Public Function RNBOsproFormatPacket(ByVal packet() As Byte, ByRef apiPacketSize As Integer) As Short
        Array.Clear(packet, 0, Math.Min(apiPacketSize, packet.Length))
        Return SP_SUCCESS
    End Function

    Public Function RNBOsproInitialize(ByVal packet() As Byte) As Short
        Return SP_SUCCESS
    End Function

    Public Function RNBOsproFindFirstUnit(ByVal packet() As Byte, ByVal developerID As Integer) As Short
        Return SP_UNIT_NOT_FOUND
    End Function

    Public Function RNBOsproQuery(ByVal packet() As Byte, ByVal address As Short, ByVal queryString() As Byte, ByVal response() As Byte, ByRef response32 As Integer, ByVal length As Short) As Short
        Return SP_UNIT_NOT_FOUND
    End Function

    Public Function RNBOsproReleaseLicense(ByRef ApiPack() As Byte, ByVal cellAdd As Short, ByRef numSubLic As Integer) As Short
        Return SP_UNIT_NOT_FOUND
    End Function

End Module
