<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Main
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
    End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    Public WithEvents txtDataFile As System.Windows.Forms.TextBox
    Public WithEvents cmdBrowseData As System.Windows.Forms.Button
    Public WithEvents lblCoName As System.Windows.Forms.Label
    Public WithEvents lblSiteNum As System.Windows.Forms.Label
    Public WithEvents lblExpireDate As System.Windows.Forms.Label
    Public WithEvents lblWarnDays As System.Windows.Forms.Label
    Public WithEvents lblGraceDays As System.Windows.Forms.Label
    Public WithEvents txtFolder As System.Windows.Forms.TextBox
    Public WithEvents cmdBrowseFolder As System.Windows.Forms.Button
    Public WithEvents cmdRenew As System.Windows.Forms.Button
    Public WithEvents cmdAbout As System.Windows.Forms.Button
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents _Label1_6 As System.Windows.Forms.Label
    Public WithEvents _Label1_5 As System.Windows.Forms.Label
    Public WithEvents _Label1_4 As System.Windows.Forms.Label
    Public WithEvents _Label1_3 As System.Windows.Forms.Label
    Public WithEvents _Label1_2 As System.Windows.Forms.Label
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.txtDataFile = New System.Windows.Forms.TextBox
        Me.cmdBrowseData = New System.Windows.Forms.Button
        Me.lblCoName = New System.Windows.Forms.Label
        Me.lblSiteNum = New System.Windows.Forms.Label
        Me.lblExpireDate = New System.Windows.Forms.Label
        Me.lblWarnDays = New System.Windows.Forms.Label
        Me.lblGraceDays = New System.Windows.Forms.Label
        Me.txtFolder = New System.Windows.Forms.TextBox
        Me.cmdBrowseFolder = New System.Windows.Forms.Button
        Me.cmdRenew = New System.Windows.Forms.Button
        Me.cmdAbout = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me._Label1_6 = New System.Windows.Forms.Label
        Me._Label1_5 = New System.Windows.Forms.Label
        Me._Label1_4 = New System.Windows.Forms.Label
        Me._Label1_3 = New System.Windows.Forms.Label
        Me._Label1_2 = New System.Windows.Forms.Label
        Me._Label1_1 = New System.Windows.Forms.Label
        Me._Label1_0 = New System.Windows.Forms.Label
        Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_Label1_0 .. _Label1_6: captions of the data file, licence fields and folder
        '
        Me._Label1_0.Location = New System.Drawing.Point(4, 8)
        Me._Label1_0.Text = "Site data file:"
        Me._Label1_1.Location = New System.Drawing.Point(4, 36)
        Me._Label1_1.Text = "Company:"
        Me._Label1_2.Location = New System.Drawing.Point(4, 58)
        Me._Label1_2.Text = "Site number:"
        Me._Label1_3.Location = New System.Drawing.Point(4, 80)
        Me._Label1_3.Text = "Expiration date:"
        Me._Label1_4.Location = New System.Drawing.Point(4, 102)
        Me._Label1_4.Text = "Warning days:"
        Me._Label1_5.Location = New System.Drawing.Point(4, 124)
        Me._Label1_5.Text = "Grace days:"
        Me._Label1_6.Location = New System.Drawing.Point(4, 152)
        Me._Label1_6.Text = "Installation folder:"
        Me.Label1.SetIndex(Me._Label1_0, CType(0, Short))
        Me.Label1.SetIndex(Me._Label1_1, CType(1, Short))
        Me.Label1.SetIndex(Me._Label1_2, CType(2, Short))
        Me.Label1.SetIndex(Me._Label1_3, CType(3, Short))
        Me.Label1.SetIndex(Me._Label1_4, CType(4, Short))
        Me.Label1.SetIndex(Me._Label1_5, CType(5, Short))
        Me.Label1.SetIndex(Me._Label1_6, CType(6, Short))
        '
        'txtDataFile
        '
        Me.txtDataFile.Location = New System.Drawing.Point(110, 6)
        Me.txtDataFile.Name = "txtDataFile"
        Me.txtDataFile.ReadOnly = True
        Me.txtDataFile.Size = New System.Drawing.Size(270, 21)
        Me.txtDataFile.TabIndex = 0
        '
        'cmdBrowseData
        '
        Me.cmdBrowseData.Location = New System.Drawing.Point(386, 4)
        Me.cmdBrowseData.Name = "cmdBrowseData"
        Me.cmdBrowseData.Size = New System.Drawing.Size(81, 25)
        Me.cmdBrowseData.TabIndex = 1
        Me.cmdBrowseData.Text = "&Browse..."
        '
        'lblCoName, lblSiteNum, lblExpireDate, lblWarnDays, lblGraceDays
        '
        Me.lblCoName.Location = New System.Drawing.Point(110, 36)
        Me.lblCoName.Name = "lblCoName"
        Me.lblCoName.Size = New System.Drawing.Size(357, 20)
        Me.lblSiteNum.Location = New System.Drawing.Point(110, 58)
        Me.lblSiteNum.Name = "lblSiteNum"
        Me.lblSiteNum.Size = New System.Drawing.Size(357, 20)
        Me.lblExpireDate.Location = New System.Drawing.Point(110, 80)
        Me.lblExpireDate.Name = "lblExpireDate"
        Me.lblExpireDate.Size = New System.Drawing.Size(357, 20)
        Me.lblWarnDays.Location = New System.Drawing.Point(110, 102)
        Me.lblWarnDays.Name = "lblWarnDays"
        Me.lblWarnDays.Size = New System.Drawing.Size(357, 20)
        Me.lblGraceDays.Location = New System.Drawing.Point(110, 124)
        Me.lblGraceDays.Name = "lblGraceDays"
        Me.lblGraceDays.Size = New System.Drawing.Size(357, 20)
        '
        'txtFolder
        '
        Me.txtFolder.Location = New System.Drawing.Point(110, 150)
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.Size = New System.Drawing.Size(270, 21)
        Me.txtFolder.TabIndex = 2
        '
        'cmdBrowseFolder
        '
        Me.cmdBrowseFolder.Location = New System.Drawing.Point(386, 148)
        Me.cmdBrowseFolder.Name = "cmdBrowseFolder"
        Me.cmdBrowseFolder.Size = New System.Drawing.Size(81, 25)
        Me.cmdBrowseFolder.TabIndex = 3
        Me.cmdBrowseFolder.Text = "B&rowse..."
        '
        'cmdRenew
        '
        Me.cmdRenew.Location = New System.Drawing.Point(214, 190)
        Me.cmdRenew.Name = "cmdRenew"
        Me.cmdRenew.Size = New System.Drawing.Size(81, 25)
        Me.cmdRenew.TabIndex = 4
        Me.cmdRenew.Text = "R&enew"
        '
        'cmdAbout
        '
        Me.cmdAbout.Location = New System.Drawing.Point(300, 190)
        Me.cmdAbout.Name = "cmdAbout"
        Me.cmdAbout.Size = New System.Drawing.Size(81, 25)
        Me.cmdAbout.TabIndex = 5
        Me.cmdAbout.Text = "&About"
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(386, 190)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(81, 25)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.Text = "&Close"
        '
        'frm_Main
        '
        Me.AcceptButton = Me.cmdRenew
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(471, 221)
        Me.Controls.Add(Me._Label1_0)
        Me.Controls.Add(Me.txtDataFile)
        Me.Controls.Add(Me.cmdBrowseData)
        Me.Controls.Add(Me._Label1_1)
        Me.Controls.Add(Me.lblCoName)
        Me.Controls.Add(Me._Label1_2)
        Me.Controls.Add(Me.lblSiteNum)
        Me.Controls.Add(Me._Label1_3)
        Me.Controls.Add(Me.lblExpireDate)
        Me.Controls.Add(Me._Label1_4)
        Me.Controls.Add(Me.lblWarnDays)
        Me.Controls.Add(Me._Label1_5)
        Me.Controls.Add(Me.lblGraceDays)
        Me.Controls.Add(Me._Label1_6)
        Me.Controls.Add(Me.txtFolder)
        Me.Controls.Add(Me.cmdBrowseFolder)
        Me.Controls.Add(Me.cmdRenew)
        Me.Controls.Add(Me.cmdAbout)
        Me.Controls.Add(Me.cmdClose)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frm_Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Renew GARRETRA Software"
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
