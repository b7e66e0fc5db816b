' The windowed renewal, driven through the main window's own handlers as a user drives it.
Imports System.IO

<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class MainWindowTests
    Inherits ProgramTest

    <Test>
    Public Sub RenewFromWindowRenewsInstallationAndCloseRemovesTempFolder()
        Dim sRoot As String = MakeRoot()
        Dim sFile As String = MakeDataFile()

        Using frm As New frm_Main, hand As New Answerer
            frm.Show()
            ' LoadDataFile is called directly, as cmdBrowseData would open a file dialog that
            ' nothing here answers.
            frm.LoadDataFile(sFile)
            ' The company name keeps the quote marks it has on the siteinfo line.
            Assert.That({frm.lblCoName.Text, frm.lblSiteNum.Text, frm.lblExpireDate.Text, frm.lblWarnDays.Text, frm.lblGraceDays.Text},
                        [Is].EqualTo({"'sample company'", "70012345", "01jan2099", "30", "15"}))
            ' The folder comes from the registry file that MakeRoot names in SELBEFEN_REGISTRY,
            ' under the 9.4m1 key that matches the data file's revision.
            Assert.That(frm.txtFolder.Text, [Is].EqualTo(sRoot))

            frm.cmdRenew.PerformClick()
            ' The Answerer closes each message box and records its text, so exactly one entry
            ' means no failure box followed the success one.
            Assert.That(hand.Messages, [Is].EqualTo({"The GARRETRA software has been renewed."}))
            frm.cmdClose.PerformClick()
        End Using
        StringAssert.Contains("siteinfo name='sample company'", File.ReadAllText(Path.Combine(sRoot, "core", "sasinst", "setinit.sss")))
        FileAssert.AreEqual(sFile, Path.Combine(sRoot, "core", "sasinst", "sid.txt"))
        ' cmdClose closes the window, and its FormClosed handler removes the unpacked temp folder.
        Assert.That(ValidPath(gsUniqueTempDir), [Is].False)
    End Sub

    <Test>
    Public Sub ExpiredLicenceIsRefusedUnlessSwitchGiven()
        Dim sRoot As String = MakeRoot()

        Using frm As New frm_Main, hand As New Answerer
            frm.Show()
            ' 01jan2020 parses with the ddMMMyyyy pattern and lies before today, so Renew refuses
            ' it and ApplySetinit is never reached.
            frm.LoadDataFile(MakeDataFile(sExpire:="01jan2020"))
            frm.cmdRenew.PerformClick()
            Assert.That(hand.Messages, Has.Count.EqualTo(1))
            StringAssert.StartsWith("The licence in this site data file has expired.", hand.Messages(0))
            Assert.That(File.ReadAllText(Path.Combine(sRoot, "core", "sasinst", "setinit.sss")), [Is].EqualTo("old setinit"))

            ' The global switch is read on each click, so setting it between clicks lets the same
            ' loaded file renew.
            gbAllowBadSetinit = True
            frm.cmdRenew.PerformClick()
            Assert.That(hand.Messages(1), [Is].EqualTo("The GARRETRA software has been renewed."))
        End Using
    End Sub

    <Test>
    Public Sub RenewAppliesSetinitOfDataFileChosenLast()
        Dim sRoot As String = MakeRoot()
        Dim MakeNamed = Function(sName As String) As String
                            Dim sFile As String = Path.Combine(Work, sName & ".txt")
                            File.WriteAllLines(sFile, {"revision=9.4m1", "[_filedata_]", "$_filename=" & sName & ".sss",
                                "$_path=x|garretra\core\sasinst", "$_stream begin", sName, "$_stream end", "[_eof_]"})
                            Return sFile
                        End Function

        Using frm As New frm_Main, hand As New Answerer
            frm.Show()
            ' "first" comes back after "second"; LoadDataFile deletes the unpacked folder each
            ' time, otherwise a leftover .sss could be the one Dir finds first and the wrong
            ' setinit would be applied.
            For Each sName As String In {"first", "second", "first"}
                frm.LoadDataFile(MakeNamed(sName))
                frm.cmdRenew.PerformClick()
                Assert.That(File.ReadAllText(Path.Combine(sRoot, "core", "sasinst", "setinit.sss")).Trim(), [Is].EqualTo(sName))
            Next
        End Using
    End Sub

    <Test>
    Public Sub RejectedDataFileIsNotTakenAndRenewAsksForOne()
        MakeRoot()

        Using frm As New frm_Main, hand As New Answerer
            frm.Show()
            ' A destination climbing out of the temp folder makes ProcessSID fail, so the data
            ' file box stays empty.
            frm.LoadDataFile(MakeDataFile(sDest:="..\..\escaped"))
            Assert.That(frm.txtDataFile.Text, [Is].Empty)
            frm.cmdRenew.PerformClick()
            ' Two boxes are expected: the unreadable message from LoadDataFile, then Renew asking
            ' for a data file because the box was left empty.
            Assert.That(hand.Messages, Has.Count.EqualTo(2))
            StringAssert.StartsWith("The site data file could not be read.", hand.Messages(0))
            Assert.That(hand.Messages(1), [Is].EqualTo("Please choose the site data file."))
        End Using
    End Sub

End Class
