Imports System.IO
Imports NET_ViperLegacy
Imports Xunit

Public Class StartupTests
    Public Sub New()
        Start()
    End Sub

    <Fact>
    Public Sub StartUpReadsRegistryAndRpsSysAndOpensTheDatabase()
        ' Each value comes from Start: the registry's PIFDataDir, RPSPath and UserLocks, and
        ' Major=6 from RPS.sys in WINDIR.
        Assert.Equal(Path.Combine(Root, "Database"), gPIFDataDir)
        Assert.Equal(Root, gAppPath)
        Assert.Equal(Root & "\" & gAppHelp, gHelpFile)
        Assert.Equal("6", gMajor)
        Assert.Equal(2, gUserLocks)
        Assert.NotNull(gErrObj)
        Assert.NotNull(gOperator)
        Assert.True(File.Exists(Path.Combine(gPIFDataDir, "RPS.db")))
    End Sub

    <Fact>
    Public Sub AFailedLoadLandsInTheErrorLog()
        ' The error log lies in the base directory. Deleting it first makes the check below prove
        ' that this failed Load wrote to it.
        Dim sLog As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RPS.err")
        File.Delete(sLog)
        Dim rc As Integer
        Answering(Sub() rc = New clsPanel With {.szGUID = "{missing}"}.Load())
        Assert.Equal(-2147220498, rc)
        Assert.Contains("-2147220498", File.ReadAllText(sLog))
    End Sub
End Class
