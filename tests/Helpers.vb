' What the tests share: the start the program makes before any job, a sample installation root
' with its registry file, site data files, and a hand that answers the dialogs and message boxes
' the program shows while a test waits on them.
Imports System.IO
Imports System.Reflection

Public MustInherit Class ProgramTest

    ''' <summary>
    ''' A folder of the test's own, under a lowercase path because the silent command line is
    ''' lowercased by the program.
    ''' </summary>
    Protected Work As String

    <SetUp>
    Public Sub StartAsMainDoes()
        Work = Path.Combine(Path.GetTempPath(), "selbefen-test-" & Guid.NewGuid().ToString("n"))
        Directory.CreateDirectory(Work)
        gbAllowBadSetinit = False
        gsLangCode = "en"
        gsLangFile = GetLangFile(gsLangCode)
        gsUniqueTempDir = GetUniqueTempDir()
    End Sub

    <TearDown>
    Public Sub CleanUp()
        ' ApplySetinit leaves the working folder in the root.
        ChDir(TestContext.CurrentContext.TestDirectory)
        CleanUpTempDir()
        Directory.Delete(Work, True)
    End Sub

    ''' <summary>
    ''' Lays out Work/root as the README shows: GARRETRA.EXE, the core catalog unless left out, and
    ''' an old setinit; the registry file points DefaultRoot at it under the given key path.
    ''' </summary>
    Protected Function MakeRoot(Optional ByVal bCatalog As Boolean = True, Optional ByVal sKey As String = "The GARRETRA System\9.4m1") As String
        Dim sRoot As String = Path.Combine(Work, "root")
        Dim sReg As String = Path.Combine(Work, "sample.reg")

        Directory.CreateDirectory(Path.Combine(sRoot, "core", "sashelp"))
        Directory.CreateDirectory(Path.Combine(sRoot, "core", "sasinst"))
        File.Copy(Path.Combine(TestContext.CurrentContext.TestDirectory, "GARRETRA.EXE"), Path.Combine(sRoot, "GARRETRA.EXE"), True)
        If bCatalog Then File.WriteAllText(Path.Combine(sRoot, "core", "sashelp", "core.garretra7bcat"), "")
        File.WriteAllText(Path.Combine(sRoot, "core", "sasinst", "setinit.sss"), "old setinit")
        File.WriteAllText(sReg, "Windows Registry Editor Version 5.00" & vbCrLf & vbCrLf &
            "[HKEY_LOCAL_MACHINE\SOFTWARE\GARRETRA Institute Inc.\" & sKey & "]" & vbCrLf &
            """DefaultRoot""=""" & sRoot.Replace("\", "\\") & """" & vbCrLf)
        Environment.SetEnvironmentVariable("SELBEFEN_REGISTRY", sReg)
        Return sRoot
    End Function

    ''' <summary>
    ''' Writes Work/sid.txt: version 9.4, revision 9.4m1 and an inline setinit carrying the licence
    ''' lines, unpacked to sDest.
    ''' </summary>
    Protected Function MakeDataFile(Optional ByVal sExpire As String = "01jan2099", Optional ByVal sDest As String = "garretra\core\sasinst") As String
        Dim sFile As String = Path.Combine(Work, "sid.txt")

        File.WriteAllLines(sFile, {"version=9.4", "revision=9.4m1", "[_filedata_]",
            "$_filename=setinit.sss", "$_path=garretra\core\sasinst|" & sDest, "$_stream begin",
            "proc setinit release='9.4';", "siteinfo name='sample company'", "site=70012345",
            "expire='" & sExpire & "'d", "warn=30 grace=15 ;", "run;", "$_stream end", "[_eof_]"})
        Return sFile
    End Function

End Class

''' <summary>
''' While it lives, closes every message box the program shows, keeping its text in Messages, and
''' hands each dialog of a type that Answer names to the action given for it.
''' </summary>
Public Class Answerer
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly mAnswers As New Dictionary(Of Type, Action(Of Form))
    Private WithEvents mTimer As New Timer With {.Interval = 100, .Enabled = True}

    Public Sub Answer(Of T As Form)(ByVal act As Action(Of T))
        mAnswers(GetType(T)) = Sub(frm) act(DirectCast(frm, T))
    End Sub

    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If frm.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)))
                frm.Close()
            ElseIf frm.Visible AndAlso mAnswers.ContainsKey(frm.GetType()) Then
                Dim act As Action(Of Form) = mAnswers(frm.GetType())
                mAnswers.Remove(frm.GetType())
                act(frm)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Dispose()
    End Sub

End Class
