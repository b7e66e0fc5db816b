' On load, the dialog replaces its caption, label and button texts with entries read from the
' language file, passing English text as the default for each, and appends the current version to
' the product label. It then restyles each control's font for the configured character set and
' size, and the OK button just closes the form.
Imports Microsoft.VisualBasic.Compatibility.VB6

Friend Class frm_About
    Inherits System.Windows.Forms.Form


    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub

    Private Sub frm_About_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.Text = FastReadINIValue("Strings", "ABOUT_CAPTION", "About Renew GARRETRA Software", gsLangFile)

        Label1(0).Text = FastReadINIValue("Strings", "ABOUT_LABEL0", "Renew GARRETRA Software", gsLangFile) & " " & BuildCurrentVersion()
        Label1(1).Text = FastReadINIValue("Strings", "ABOUT_LABEL1", "Copyright © 2003-2008 GARRETRA Institute Inc., Sampletown, USA", gsLangFile)
        Label1(2).Text = FastReadINIValue("Strings", "ABOUT_LABEL2", "All Rights Reserved", gsLangFile)

        Command1.Text = FastReadINIValue("Strings", "BUTTON_OK", "OK", gsLangFile)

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
