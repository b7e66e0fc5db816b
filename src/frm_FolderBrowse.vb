' Shows a folder picker where the drive list sets the directory list, which fills the path box; OK
' copies that box into sPath and Cancel empties it. Load reads captions from the language file,
' seeds the controls from sPath and applies the configured character set, font and size, while
' mbLoading stops the change handlers from acting.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6
Friend Class frm_FolderBrowse
	Inherits System.Windows.Forms.Form
	
	Const COMMAND_OK As Short = 0
	Const COMMAND_CANCEL As Short = 1
	
	''' <summary>
	''' The caller sets this to the starting folder before showing the form and reads the chosen
	''' path from it afterwards.
	''' </summary>
	Public sPath As String
	
	''' <summary>
	''' Without this, setting Drive1.Drive during Load would reset Dir1 to the drive root and
	''' overwrite the path box.
	''' </summary>
	Dim mbLoading As Boolean
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Dim Index As Short = Command1.GetIndex(eventSender)
		
		Select Case Index
			Case COMMAND_OK
				sPath = Text1.Text
			Case Else
				sPath = ""
		End Select
		
		Me.Close()
	End Sub
	
	Private Sub Dir1_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Dir1.Change
		If Not mbLoading Then
			Text1.Text = Dir1.Path
		End If
		
	End Sub
	
	Private Sub Drive1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Drive1.SelectedIndexChanged
		If Not mbLoading Then
			Dir1.Path = Drive1.Drive
		End If
		
	End Sub
	
	Private Sub frm_FolderBrowse_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		mbLoading = True
		
		Me.Text = FastReadINIValue("Strings", "FOLDER_BROWSE_CAPTION", "Choose Folder", gsLangFile)
		
		Label1(0).Text = FastReadINIValue("Strings", "FOLDER_BROWSE_TITLE", "Please choose the folder.", gsLangFile)
		Label1(1).Text = FastReadINIValue("Strings", "FOLDER_LABEL_FOLDER", "&Folder:", gsLangFile)
		Label1(2).Text = FastReadINIValue("Strings", "FOLDER_LABEL_DRIVE", "&Drive:", gsLangFile)
		Label1(3).Text = FastReadINIValue("Strings", "FOLDER_LABEL_DIR", "D&irectory:", gsLangFile)
		
		Command1(COMMAND_OK).Text = FastReadINIValue("Strings", "BUTTON_OK", "OK", gsLangFile)
		Command1(COMMAND_CANCEL).Text = FastReadINIValue("Strings", "BUTTON_CANCEL", "Cancel", gsLangFile)
		
		If ValidPath(sPath) Then
			' Only drive-letter paths such as "C:\Data" are applied, by selecting drive "C:" first
			' and then the directory.
			If Mid(sPath, 2, 1) = ":" Then
				Drive1.Drive = Mid(sPath, 1, 2)
				Dir1.Path = sPath
				Text1.Text = sPath
			Else
				Text1.Text = Dir1.Path
			End If
		Else
			Text1.Text = Dir1.Path
		End If
		
		'Set font size and type to display symbols properly:
		On Error Resume Next
		Dim ctlControl As System.Windows.Forms.Control
		' Each control gets the character set, then the default font name when the set is 0, then
		' the size.
		For Each ctlControl In Me.Controls
			ctlControl.Font = FontChangeGdiCharSet(ctlControl.Font, gsCharset)
			If gsCharset = 0 Then ctlControl.Font = FontChangeName(ctlControl.Font, gsDefaultFont)
			ctlControl.Font = FontChangeSize(ctlControl.Font, glFontSize)
		Next ctlControl
		On Error GoTo 0
		
		ctlControl = Nothing
		
		' From here on, user changes to the drive or directory update the path box.
		mbLoading = False
	End Sub
	
	Private Sub Text1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Enter
		With Text1
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
End Class
