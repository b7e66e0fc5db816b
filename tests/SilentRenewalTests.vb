' The silent renewal from the command line, and the unpacking, registry lookup and setinit run
' that it rests on.
Imports System.IO

<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class SilentRenewalTests
    Inherits ProgramTest

    <Test>
    Public Sub SilentRunRenewsInstallationAndRemovesTempFolder()
        Dim sRoot As String = MakeRoot()
        Dim sFile As String = MakeDataFile()
        Dim sTemp As String = Directory.CreateDirectory(Path.Combine(Work, "temp")).FullName
        ' The outer quotes group the argument and each \" yields a literal quote, so the program
        ' receives the datafile switch with its quote marks kept.
        Dim psi As New ProcessStartInfo("mono", "SelbeFen.exe /s ""\""datafile:" & sFile & "\""""") With {
            .UseShellExecute = False, .WorkingDirectory = TestContext.CurrentContext.TestDirectory}

        ' Mono reads TMPDIR for the temp path, so the program's unique temp folder is made under
        ' sTemp, where the test can check it was removed.
        psi.EnvironmentVariables("TMPDIR") = sTemp
        Using run As Process = Process.Start(psi)
            ' The wait is bounded at 60 seconds so a hung run fails instead of blocking.
            Assert.That(run.WaitForExit(60000), [Is].True)
        End Using

        StringAssert.Contains("siteinfo name='sample company'", File.ReadAllText(Path.Combine(sRoot, "core", "sasinst", "setinit.sss")))
        FileAssert.AreEqual(sFile, Path.Combine(sRoot, "core", "sasinst", "sid.txt"))
        ' The NOTE line in the root's setinit.log is what marks success;
        ' LogWithoutNoteFailsAndCopiesNoDataFile shows a log lacking it is a failure.
        StringAssert.Contains("NOTE: Siteinfo data have been updated.", File.ReadAllText(Path.Combine(sRoot, "setinit.log")))
        Assert.That(Directory.GetFileSystemEntries(sTemp), [Is].Empty)
    End Sub

    <Test>
    Public Sub MissingCoreCatalogFailsWithItsMessage()
        Dim sRoot As String = MakeRoot(bCatalog:=False)
        Dim sFile As String = MakeDataFile()
        Dim sLog As String = ""

        Using hand As New Answerer
            ' The data file doubles as the setinit here; the missing catalog stops ApplySetinit
            ' before the setinit is run, and its message ends with the root.
            Assert.That(ApplySetinit(sFile, sFile, sRoot, sRoot, sLog), [Is].False)
            Assert.That(hand.Messages, Has.Count.EqualTo(1))
            StringAssert.EndsWith(sRoot, hand.Messages(0))
        End Using
        Assert.That(bNoCoreCatalogError, [Is].True)
        ' The old setinit is left untouched because the run stopped before the copy.
        Assert.That(File.ReadAllText(Path.Combine(sRoot, "core", "sasinst", "setinit.sss")), [Is].EqualTo("old setinit"))
    End Sub

    <Test>
    Public Sub LogWithoutNoteFailsAndCopiesNoDataFile()
        Dim sRoot As String = MakeRoot()
        Dim sFile As String = MakeDataFile()
        Dim sEmpty As String = Path.Combine(Work, "empty.sss")
        Dim sLog As String = ""

        File.WriteAllText(sEmpty, "")
        Assert.That(ApplySetinit(sFile, sEmpty, sRoot, sRoot, sLog), [Is].False)
        ' Neither flag is set, so frm_Main would show its general failure message pointing at the
        ' log.
        Assert.That(bNoCoreCatalogError Or bReadOnlyError, [Is].False)
        ' The data file is copied into the root only on success.
        Assert.That(File.Exists(Path.Combine(sRoot, "core", "sasinst", "sid.txt")), [Is].False)
    End Sub

    <Test>
    Public Sub ProcessSIDUnpacksSetinitAndFillsLicenceFields()
        Dim sVer As String = "", sRev As String = ""

        ' ProcessSID hands back the version and revision by reference and fills the global licence
        ' fields as it reads the setinit.
        Assert.That(ProcessSID(MakeDataFile(), gsUniqueTempDir, sVer, sRev), [Is].True)
        Assert.That({sVer, sRev}, [Is].EqualTo({"9.4", "9.4m1"}))
        Assert.That({gsCoName, gsSiteNum, gsExpireDate, gsWarnDays, gsGraceDays},
                    [Is].EqualTo({"'sample company'", "70012345", "01jan2099", "30", "15"}))
        Assert.That(File.Exists(JoinPath(gsUniqueTempDir, "garretra\core\sasinst\setinit.sss")), [Is].True)
    End Sub

    <Test>
    Public Sub ProcessSIDRejectsDestinationOutsideRootAndMarkersOutOfOrder()
        Dim sVer As String = "", sRev As String = ""
        Dim sFile As String = MakeDataFile(sDest:="..\..\escaped")

        Assert.That(ProcessSID(sFile, gsUniqueTempDir, sVer, sRev), [Is].False)
        ' No folder named escaped may appear beside the temp folder, which shows nothing was
        ' written outside it.
        Assert.That(Directory.Exists(Path.Combine(Path.GetDirectoryName(gsUniqueTempDir.TrimEnd("\"c)), "escaped")), [Is].False)

        ' A stream end without a begin has to be refused.
        File.WriteAllLines(sFile, {"[_filedata_]", "$_filename=setinit.sss", "$_path=a|a", "$_stream end", "[_eof_]"})
        Assert.That(ProcessSID(sFile, gsUniqueTempDir, sVer, sRev), [Is].False)
    End Sub

    <Test>
    Public Sub ProcessSIDReadsDataFileAgainAfterMissingCopySource()
        Dim sVer As String = "", sRev As String = ""
        Dim sFile As String = Path.Combine(Work, "sid.txt")

        ' "$_stream file" copies the named file from the source part of $_path; src does not exist
        ' yet, so this read fails.
        File.WriteAllLines(sFile, {"[_filedata_]", "$_filename=setinit.sss", "$_path=src|garretra\core\sasinst", "$_stream file", "[_eof_]"})
        Assert.That(ProcessSID(sFile, gsUniqueTempDir, sVer, sRev), [Is].False)
        File.WriteAllText(Path.Combine(Directory.CreateDirectory(Path.Combine(Work, "src")).FullName, "setinit.sss"), "copied")
        ' Once src beside the data file holds the setinit, the same file reads, so the failed read
        ' left nothing behind that blocks a retry.
        Assert.That(ProcessSID(sFile, gsUniqueTempDir, sVer, sRev), [Is].True)
    End Sub

    <Test>
    Public Sub TempFolderThatCannotBeMadeStopsWithItsMessage()
        Dim sTmp As String = Environment.GetEnvironmentVariable("TMPDIR")
        Dim sNotAFolder As String = Path.Combine(Work, "file")

        File.WriteAllText(sNotAFolder, "")
        ' A plain file in place of the temp root makes the unique temp folder impossible to
        ' create.
        Environment.SetEnvironmentVariable("TMPDIR", sNotAFolder)
        Try
            Using hand As New Answerer
                ' frm_Main is answered with Close in case Main goes on to show it, so the call
                ' returns.
                hand.Answer(Of frm_Main)(Sub(frm) frm.Close())
                Main()
                Assert.That(hand.Messages, [Is].EqualTo({"The temporary working directory could not be created."}))
            End Using
        Finally
            ' TMPDIR is restored even when an assertion fails, so later tests use the real temp
            ' folder.
            Environment.SetEnvironmentVariable("TMPDIR", sTmp)
        End Try
    End Sub

    <Test>
    Public Sub InstallationFolderFallsBackToVersionAndTo64BitKey()
        Dim sRoot As String = MakeRoot(sKey:="The GARRETRA System\9.4")

        ' Only the version key exists, so the lookup by revision finds nothing and falls back to
        ' the version.
        Assert.That(GetGARRETRADir("9.4", "9.4m1"), [Is].EqualTo(sRoot))
        ' The second root rewrites the registry file with only the 64-bit key for the revision, at
        ' the same Work/root path, so the same root is expected.
        MakeRoot(sKey:="GARRETRA 64 System\9.4m1")
        Assert.That(GetGARRETRADir("9.4", "9.4m1"), [Is].EqualTo(sRoot))
    End Sub

End Class
