' Stands in for the host-side parts of the main program (RAMVMain) that the library calls or makes
' by ProgId: settings, the panel data-file store, string encryption, the running-service proxy, date
' formats; the communication object is in Unattended.vb.
Imports System.IO
Imports System.Globalization
Imports NET_RpsTLB

Namespace RAMV.GlobalSettings
    Public Class CGlobalSettings
        ''' <summary>The program folder; its Resources\ApplicationImages.resources holds the toolbar images.</summary>
        Public Shared Function GetResxFolder() As String
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c)
        End Function
    End Class
End Namespace

Namespace RAMV.DatFileIntegration
    ''' <summary>
    ''' A panel's data file is stored as &lt;PIFDataDir&gt;\&lt;GUID&gt;.dat (PIFDataDir from
    ''' HKLM\SOFTWARE\Ixdalin\RPS\Setup, default c:\RPS\Database); callers work on a named copy of it
    ''' in the temp folder.
    ''' </summary>
    Public Class DatFileOperations
        Private Shared Function Stored(guid As String) As String
            Dim dir = CStr(Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Ixdalin\RPS\Setup", "PIFDataDir", Nothing))
            Return If(dir = "", "c:\RPS\Database", dir) & "\" & guid & ".dat"
        End Function

        Private Shared Function Temp(name As String) As String
            Return Path.Combine(Path.GetTempPath(), name)
        End Function

        ''' <summary>Copies the panel's stored file to the temp file and returns its path.</summary>
        Public Function CreateTempDat(guid As String, name As String) As String
            File.Copy(Stored(guid), Temp(name), True)
            Return Temp(name)
        End Function

        ''' <summary>Stores the temp file as the panel's data file.</summary>
        Public Function UpdateDATFileInDatabase(guid As String, name As String) As Integer
            File.Copy(Temp(name), Stored(guid), True)
            Return 0
        End Function

        Public Sub DeleteTempDatFile(name As String)
            File.Delete(Temp(name))
        End Sub
    End Class
End Namespace

Namespace RAMV.Encryption
    ''' <summary>Reversible: the UTF-8 bytes XOR a fixed key, written as Base64.</summary>
    Public Class CCrypt
        Private Shared ReadOnly K As Byte() = System.Text.Encoding.ASCII.GetBytes("RAMV.Encryption")

        Public Function EncryptString(s As String) As String
            Return Convert.ToBase64String(Mix(System.Text.Encoding.UTF8.GetBytes(s)))
        End Function

        Public Function DecryptString(s As String) As String
            Return System.Text.Encoding.UTF8.GetString(Mix(Convert.FromBase64String(s)))
        End Function

        Private Shared Function Mix(b As Byte()) As Byte()
            For i = 0 To b.Length - 1
                b(i) = b(i) Xor K(i Mod K.Length)
            Next
            Return b
        End Function
    End Class
End Namespace

Namespace BRATEZA.Encryption
    Public Class CCrypt
        Inherits RAMV.Encryption.CCrypt
    End Class
End Namespace

Namespace RPSProxy
    Public Class RunningService
        ''' <summary>The running main program's main window, if any.</summary>
        Public Function GetAppObject() As Object
            Return If(System.Windows.Forms.Application.OpenForms.Count > 0, System.Windows.Forms.Application.OpenForms(0), Nothing)
        End Function
    End Class
End Namespace

Namespace DateConversions
    ''' <summary>Date and time formats of the current culture.</summary>
    Public Class [CDate]
        Private Shared Function F() As DateTimeFormatInfo
            Return CultureInfo.CurrentCulture.DateTimeFormat
        End Function

        ' The short date pattern without its year, e.g. "M/d/yyyy" gives "M/d".
        Private Shared Function DayMonth() As String
            Return Text.RegularExpressions.Regex.Replace(F.ShortDatePattern, "[^dM]*y+[^dM]*", "")
        End Function

        Public Function BuildDayMonth(d As Date) As String
            Return d.ToString(DayMonth())
        End Function

        Public Function GetDateTimeFormatWithoutSec() As String
            Return F.ShortDatePattern & " " & F.ShortTimePattern
        End Function

        Public Function GetDateTimeFormatWithoutYearAndSec() As String
            Return DayMonth() & " " & F.ShortTimePattern
        End Function

        Public Function GetTimeFormatWithoutSec() As String
            Return F.ShortTimePattern
        End Function
    End Class
End Namespace
