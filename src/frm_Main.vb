' The main window of the windowed renewal. Browse picks the site data file and unpacks it with
' ProcessSID into the temporary folder, showing the licence fields it carries and the installation
' folder found in the registry. Renew applies the unpacked setinit to the chosen folder with
' ApplySetinit; an expired licence is refused unless the allowexpiredlicense switch was given.
' Closing the window removes the temporary folder.
Imports Microsoft.VisualBasic.Compatibility.VB6

Friend Class frm_Main
    Inherits System.Windows.Forms.Form


    Private Sub cmdBrowseData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseData.Click
        Dim sFile As String

        sFile = OpenFileDialog(Me.Handle.ToInt32, 0, "", "", FastReadINIValue("Strings", "MAIN_OPEN_TITLE", "Choose the Site Data File", gsLangFile))
        If Len(sFile) > 0 Then
            Call LoadDataFile(sFile)
        End If
    End Sub

    ''' <summary>
    ''' Unpacks sFile and shows its licence fields; the installation folder box is filled only when
    ''' the registry knows a root for the file's version or revision. The setinit of a data file
    ''' chosen before is removed first, as Renew applies the first one it finds, and the data file
    ''' box keeps only a file that was read.
    ''' </summary>
    Public Sub LoadDataFile(ByVal sFile As String)
        Dim sSIDVer As String = ""
        Dim sSIDRev As String = ""
        Dim sDir As String

        Call DeleteDir(JoinPath(gsUniqueTempDir, "garretra\core\sasinst"))
        txtDataFile.Text = ""
        If ProcessSID(sFile, gsUniqueTempDir, sSIDVer, sSIDRev) Then
            txtDataFile.Text = sFile
            lblCoName.Text = gsCoName
            lblSiteNum.Text = gsSiteNum
            lblExpireDate.Text = gsExpireDate
            lblWarnDays.Text = gsWarnDays
            lblGraceDays.Text = gsGraceDays
            sDir = GetGARRETRADir(sSIDVer, sSIDRev)
            If Len(sDir) > 0 Then
                txtFolder.Text = sDir
            End If
        Else
            MsgBox(FastReadINIValue("Strings", "MSG_DATAFILE_UNREADABLE", "The site data file could not be read.", gsLangFile) & vbLf & vbLf & sFile, MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub cmdBrowseFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseFolder.Click
        Using frm As New frm_FolderBrowse
            frm.sPath = txtFolder.Text
            frm.ShowDialog(Me)
            ' An empty path means the dialog was cancelled.
            If Len(frm.sPath) > 0 Then
                txtFolder.Text = frm.sPath
            End If
        End Using
    End Sub

    Private Sub cmdRenew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRenew.Click
        Dim dtExpire As Date
        Dim sSetinitDir As String
        Dim sSetinitFile As String
        Dim sLogFile As String = ""

        If Len(txtDataFile.Text) = 0 Then
            MsgBox(FastReadINIValue("Strings", "MSG_NO_DATAFILE", "Please choose the site data file.", gsLangFile), MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        If Len(txtFolder.Text) = 0 Then
            MsgBox(FastReadINIValue("Strings", "MSG_NO_FOLDER", "Please choose the installation folder.", gsLangFile), MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If

        ' The expiry date is held as ddmmmyyyy, such as 01jan2030.
        If Not gbAllowBadSetinit _
          AndAlso Date.TryParseExact(gsExpireDate, "ddMMMyyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtExpire) _
          AndAlso dtExpire < Today Then
            MsgBox(FastReadINIValue("Strings", "MSG_LICENSE_EXPIRED", "The licence in this site data file has expired.", gsLangFile) & vbLf & vbLf & gsExpireDate, MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If

        sSetinitDir = JoinPath(gsUniqueTempDir, "garretra\core\sasinst")
        sSetinitFile = JoinPath(sSetinitDir, Dir(JoinPath(sSetinitDir, "*.sss")))

        If ApplySetinit(txtDataFile.Text, sSetinitFile, txtFolder.Text, txtFolder.Text, sLogFile) Then
            MsgBox(FastReadINIValue("Strings", "MSG_RENEW_SUCCESS", "The GARRETRA software has been renewed.", gsLangFile), MsgBoxStyle.Information, Me.Text)
        ElseIf Not bReadOnlyError And Not bNoCoreCatalogError Then
            ' ApplySetinit has shown its own message for these two errors.
            MsgBox(FastReadINIValue("Strings", "MSG_RENEW_FAILED", "The GARRETRA software could not be renewed. See the log file:", gsLangFile) & vbLf & vbLf & sLogFile, MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub cmdAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAbout.Click
        Using frm As New frm_About
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub frm_Main_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Main does not clean up after the windowed run, so the window does.
        Call CleanUpTempDir()
    End Sub

    Private Sub frm_Main_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.Text = FastReadINIValue("Strings", "MAIN_CAPTION", "Renew GARRETRA Software", gsLangFile)

        Label1(0).Text = FastReadINIValue("Strings", "MAIN_LABEL_DATAFILE", "Site data file:", gsLangFile)
        Label1(1).Text = FastReadINIValue("Strings", "MAIN_LABEL_CONAME", "Company:", gsLangFile)
        Label1(2).Text = FastReadINIValue("Strings", "MAIN_LABEL_SITENUM", "Site number:", gsLangFile)
        Label1(3).Text = FastReadINIValue("Strings", "MAIN_LABEL_EXPIRE", "Expiration date:", gsLangFile)
        Label1(4).Text = FastReadINIValue("Strings", "MAIN_LABEL_WARN", "Warning days:", gsLangFile)
        Label1(5).Text = FastReadINIValue("Strings", "MAIN_LABEL_GRACE", "Grace days:", gsLangFile)
        Label1(6).Text = FastReadINIValue("Strings", "MAIN_LABEL_FOLDER", "Installation folder:", gsLangFile)

        cmdBrowseData.Text = FastReadINIValue("Strings", "BUTTON_BROWSE_DATA", "&Browse...", gsLangFile)
        cmdBrowseFolder.Text = FastReadINIValue("Strings", "BUTTON_BROWSE_FOLDER", "B&rowse...", gsLangFile)
        cmdRenew.Text = FastReadINIValue("Strings", "BUTTON_RENEW", "R&enew", gsLangFile)
        cmdAbout.Text = FastReadINIValue("Strings", "BUTTON_ABOUT", "&About", gsLangFile)
        cmdClose.Text = FastReadINIValue("Strings", "BUTTON_CLOSE", "&Close", gsLangFile)

        Dim ctl As Control
        ' An error while changing any font is skipped, so the loop still reaches the remaining
        ' controls.
        On Error Resume Next
        For Each ctl In Me.Controls
            ctl.Font = FontChangeGdiCharSet(ctl.Font, gsCharset)
            If gsCharset = 0 Then
                ctl.Font = FontChangeName(ctl.Font, gsDefaultFont)
            End If
            ctl.Font = FontChangeSize(ctl.Font, glFontSize)
        Next
        On Error GoTo 0
        ctl = Nothing

    End Sub
End Class
