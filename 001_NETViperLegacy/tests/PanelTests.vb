Imports System.IO
Imports NET_ViperLegacy
Imports Xunit

Public Class PanelTests
    Public Sub New()
        Start()
    End Sub

    <Fact>
    Public Sub PanelIsSavedAndLoadedByItsLockAndRefusedToASecondOperator()
        Dim alice As clsOperator = NewOperator("alice" & Now.Ticks, 5)
        Dim bob As clsOperator = NewOperator("bob" & Now.Ticks, 5)
        Dim saved As clsPanel = NewPanel("Shop " & Now.Ticks)
        Assert.Equal(-2147218200, ChkForDuplicatePnlNames(saved.sName))

        Dim mine As New clsPanel With {.szGUID = saved.szGUID}
        Dim theirs As New clsPanel With {.szGUID = saved.szGUID}
        Assert.Equal(0, mine.Load())
        Assert.Equal(0, theirs.Load())
        Try
            Assert.Equal(0, mine.LockRecord(True, alice))
            Assert.Equal(saved.sName, mine.sName)
            Assert.Equal(1, mine.lPanelTypeID)
            Assert.EndsWith("9412.peg", mine.PEGFileName)
            Assert.Contains("PanelName=EXAMPLE PANEL", File.ReadAllText(mine.PIFDataFileName))

            Assert.Equal(-2147218148, theirs.LockRecord(True, bob, 60000, False))
            Dim rc As Integer
            Dim shown As List(Of String) = Answering(Sub() rc = theirs.LockRecord(True, bob))
            Assert.Equal(-2147218148, rc)
            Assert.Contains(alice.szUserName, Assert.Single(shown))
        Finally
            mine.LockRecord(False)
        End Try
        Assert.Equal(0, theirs.LockRecord(True, bob))
        theirs.LockRecord(False)

        Assert.Equal(0, saved.Delete())
        Assert.Equal(0, ChkForDuplicatePnlNames(saved.sName))
    End Sub
End Class
