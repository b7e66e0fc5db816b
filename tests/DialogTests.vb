' The About and Folder dialogs, opened as the program opens them, and the language file's fallback.
Imports System.IO

<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class DialogTests
    Inherits ProgramTest

    <Test>
    Public Sub UnknownLocaleFallsBackToEnglishFileBesideExe()
        ' GetLangFile takes the code by reference and is expected to rewrite it to the code of the
        ' file it falls back to, so the unknown "xx" must come back as "en".
        Dim sCode As String = "xx"
        Dim sFile As String = GetLangFile(sCode)

        Assert.That(sCode, [Is].EqualTo("en"))
        Assert.That(Path.GetFileName(sFile), [Is].EqualTo("SelbeFen-en.ini"))
        Assert.That(FastReadINIValue("Strings", "BUTTON_CANCEL", "", sFile), [Is].EqualTo("Cancel"))
    End Sub

    <Test>
    Public Sub AboutFromMainWindowShowsVersion()
        Dim sShown As String = ""

        Using frm As New frm_Main, hand As New Answerer
            frm.Show()
            ' The answer is registered before the click because cmdAbout shows frm_About modally,
            ' so PerformClick does not return until the dialog closes; the Answerer's timer keeps
            ' ticking inside the dialog's message loop and presses its button.
            hand.Answer(Of frm_About)(Sub(dlg)
                                          sShown = dlg.Label1(0).Text
                                          dlg.Command1.PerformClick()
                                      End Sub)
            frm.cmdAbout.PerformClick()
        End Using
        Assert.That(sShown, [Is].EqualTo("Renew GARRETRA Software " & BuildCurrentVersion()))
    End Sub

    <Test>
    Public Sub FolderEnteredInListIsReturnedOnOk()
        Directory.CreateDirectory(Path.Combine(Work, "chosen"))
        Using frm As New frm_FolderBrowse, hand As New Answerer
            hand.Answer(Of frm_FolderBrowse)(Sub(dlg)
                                                 ' Setting Dir1.Path stands for the user opening the
                                                 ' folder in the list; index 0 of Command1 is taken
                                                 ' as OK and index 1 as Cancel.
                                                 dlg.Dir1.Path = Path.Combine(Work, "chosen")
                                                 dlg.Command1(0).PerformClick()
                                             End Sub)
            frm.ShowDialog()
            Assert.That(frm.sPath, [Is].EqualTo(Path.Combine(Work, "chosen")))
        End Using
    End Sub

    <Test>
    Public Sub FolderCancelReturnsEmpty()
        Using frm As New frm_FolderBrowse, hand As New Answerer
            frm.sPath = Work
            hand.Answer(Of frm_FolderBrowse)(Sub(dlg) dlg.Command1(1).PerformClick())
            frm.ShowDialog()
            ' Cancel empties sPath even though a path was set before, which cmdBrowseFolder_Click
            ' relies on to keep the folder box unchanged.
            Assert.That(frm.sPath, [Is].EqualTo(""))
        End Using
    End Sub

End Class
