<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdateForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.RunButton = New System.Windows.Forms.Button()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.HintLabel = New System.Windows.Forms.Label()
        Me.CompressFilesButton = New System.Windows.Forms.Button()
        Me.AlertsGroup = New System.Windows.Forms.GroupBox()
        Me.ExtractButton = New System.Windows.Forms.Button()
        Me.CompressButton = New System.Windows.Forms.Button()
        Me.CompressDirectoryButton = New System.Windows.Forms.Button()
        Me.AlertLabelLow = New System.Windows.Forms.Label()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.AlertLabelMid = New System.Windows.Forms.Label()
        Me.AlertLabelHigh = New System.Windows.Forms.Label()
        Me.DiagnoseButton = New System.Windows.Forms.Button()
        Me.CopyButton = New System.Windows.Forms.Button()
        Me.LogBox = New System.Windows.Forms.ListBox()
        Me.AlertsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'RunButton
        '
        Me.RunButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RunButton.Image = CType(Global.Resources.Lightning, System.Drawing.Image)
        Me.RunButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.RunButton.Location = New System.Drawing.Point(593, 407)
        Me.RunButton.Name = "Button1"
        Me.RunButton.Size = New System.Drawing.Size(126, 32)
        Me.RunButton.TabIndex = 0
        Me.RunButton.Text = "Update"
        Me.RunButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RunButton.UseVisualStyleBackColor = True
        '
        'ProgressBar
        '
        Me.ProgressBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar.Location = New System.Drawing.Point(2, 445)
        Me.ProgressBar.Name = "ProgressBar1"
        Me.ProgressBar.Size = New System.Drawing.Size(717, 26)
        Me.ProgressBar.Step = 1
        Me.ProgressBar.TabIndex = 1
        '
        'StatusLabel
        '
        Me.StatusLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(3, 426)
        Me.StatusLabel.Name = "Label1"
        Me.StatusLabel.Size = New System.Drawing.Size(50, 13)
        Me.StatusLabel.TabIndex = 2
        Me.StatusLabel.Text = "Getting 1"
        '
        'HintLabel
        '
        Me.HintLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HintLabel.AutoSize = True
        Me.HintLabel.Location = New System.Drawing.Point(3, 399)
        Me.HintLabel.Name = "Label2"
        Me.HintLabel.Size = New System.Drawing.Size(46, 13)
        Me.HintLabel.TabIndex = 3
        Me.HintLabel.Text = "Label2"
        Me.HintLabel.Visible = False
        '
        'CompressFilesButton
        '
        Me.CompressFilesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CompressFilesButton.Location = New System.Drawing.Point(427, 407)
        Me.CompressFilesButton.Name = "Button2"
        Me.CompressFilesButton.Size = New System.Drawing.Size(134, 32)
        Me.CompressFilesButton.TabIndex = 4
        Me.CompressFilesButton.Text = "CopySelectedFile"
        Me.CompressFilesButton.UseVisualStyleBackColor = True
        Me.CompressFilesButton.Visible = False
        '
        'AlertsGroup
        '
        Me.AlertsGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AlertsGroup.Controls.Add(Me.ExtractButton)
        Me.AlertsGroup.Controls.Add(Me.CompressButton)
        Me.AlertsGroup.Controls.Add(Me.CompressDirectoryButton)
        Me.AlertsGroup.Controls.Add(Me.AlertLabelLow)
        Me.AlertsGroup.Controls.Add(Me.TitleLabel)
        Me.AlertsGroup.Controls.Add(Me.AlertLabelMid)
        Me.AlertsGroup.Controls.Add(Me.AlertLabelHigh)
        Me.AlertsGroup.Location = New System.Drawing.Point(6, 1)
        Me.AlertsGroup.Name = "GroupBox1"
        Me.AlertsGroup.Size = New System.Drawing.Size(713, 146)
        Me.AlertsGroup.TabIndex = 5
        Me.AlertsGroup.TabStop = False
        Me.AlertsGroup.Text = "Update"
        '
        'ExtractButton
        '
        Me.ExtractButton.Location = New System.Drawing.Point(9, 13)
        Me.ExtractButton.Name = "CreateMyAppUpdate"
        Me.ExtractButton.Size = New System.Drawing.Size(106, 32)
        Me.ExtractButton.TabIndex = 10
        Me.ExtractButton.Text = "Create Zip File"
        Me.ExtractButton.UseVisualStyleBackColor = True
        Me.ExtractButton.Visible = False
        '
        'CompressButton
        '
        Me.CompressButton.Location = New System.Drawing.Point(121, 13)
        Me.CompressButton.Name = "CopyMyAppUpdate"
        Me.CompressButton.Size = New System.Drawing.Size(94, 32)
        Me.CompressButton.TabIndex = 9
        Me.CompressButton.Text = "Copy D:\MyApp"
        Me.CompressButton.UseVisualStyleBackColor = True
        Me.CompressButton.Visible = False
        '
        'CompressDirectoryButton
        '
        Me.CompressDirectoryButton.Location = New System.Drawing.Point(553, 11)
        Me.CompressDirectoryButton.Name = "GetMyAppUpdate"
        Me.CompressDirectoryButton.Size = New System.Drawing.Size(145, 32)
        Me.CompressDirectoryButton.TabIndex = 8
        Me.CompressDirectoryButton.Text = "Get MyAppUpdate Files:"
        Me.CompressDirectoryButton.UseVisualStyleBackColor = True
        Me.CompressDirectoryButton.Visible = False
        '
        'AlertLabelLow
        '
        Me.AlertLabelLow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.AlertLabelLow.ForeColor = System.Drawing.Color.Red
        Me.AlertLabelLow.Location = New System.Drawing.Point(6, 114)
        Me.AlertLabelLow.Name = "Label6"
        Me.AlertLabelLow.Size = New System.Drawing.Size(705, 20)
        Me.AlertLabelLow.TabIndex = 7
        Me.AlertLabelLow.Text = "3. Deletes: Writes, Overwrites, Deletes And Gettings Updates: MyAppUpdateFile, Ap" & _
    "pRun.exe And Copies To: appName.exe + appName.exe.log4net.dll"
        '
        'TitleLabel
        '
        Me.TitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.TitleLabel.ForeColor = System.Drawing.Color.Red
        Me.TitleLabel.Location = New System.Drawing.Point(6, 19)
        Me.TitleLabel.Name = "Label7"
        Me.TitleLabel.Size = New System.Drawing.Size(697, 20)
        Me.TitleLabel.TabIndex = 6
        Me.TitleLabel.Text = "Warning Do Not Modify Release Files, Updates, Copy: appName.exe, appName.exe.log4" & _
    "net.dll, MyAppUpdate Files Otherwise Update Will Fail"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AlertLabelMid
        '
        Me.AlertLabelMid.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.AlertLabelMid.ForeColor = System.Drawing.Color.Red
        Me.AlertLabelMid.Location = New System.Drawing.Point(6, 83)
        Me.AlertLabelMid.Name = "Label3"
        Me.AlertLabelMid.Size = New System.Drawing.Size(705, 20)
        Me.AlertLabelMid.TabIndex = 5
        Me.AlertLabelMid.Text = "2. Copies Folder Files: appName.exe, appName.config, appName.exe.log4net.dll To So" & _
    "me Folder Not Included In Release"
        '
        'AlertLabelHigh
        '
        Me.AlertLabelHigh.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.AlertLabelHigh.ForeColor = System.Drawing.Color.Red
        Me.AlertLabelHigh.Location = New System.Drawing.Point(6, 48)
        Me.AlertLabelHigh.Name = "Label4"
        Me.AlertLabelHigh.Size = New System.Drawing.Size(692, 20)
        Me.AlertLabelHigh.TabIndex = 4
        Me.AlertLabelHigh.Text = "1. Gets Update Components: GetMyAppUpdate: MyAppUpdateFile.exe,MyAppUpdateFile.exe" & _
    ".config, Unzips Release To: appName.exe, appName.config, appName.exe.log4net.dll"
        '
        'DiagnoseButton
        '
        Me.DiagnoseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DiagnoseButton.Location = New System.Drawing.Point(195, 407)
        Me.DiagnoseButton.Name = "Button4"
        Me.DiagnoseButton.Size = New System.Drawing.Size(104, 32)
        Me.DiagnoseButton.TabIndex = 11
        Me.DiagnoseButton.Text = "Create Backup"
        Me.DiagnoseButton.UseVisualStyleBackColor = True
        Me.DiagnoseButton.Visible = False
        '
        'CopyButton
        '
        Me.CopyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CopyButton.Location = New System.Drawing.Point(305, 407)
        Me.CopyButton.Name = "Button5"
        Me.CopyButton.Size = New System.Drawing.Size(116, 32)
        Me.CopyButton.TabIndex = 6
        Me.CopyButton.Text = "Zip Backup"
        Me.CopyButton.UseVisualStyleBackColor = True
        Me.CopyButton.Visible = False
        '
        'LogBox
        '
        Me.LogBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LogBox.FormattingEnabled = True
        Me.LogBox.Location = New System.Drawing.Point(6, 153)
        Me.LogBox.Name = "ListBox1"
        Me.LogBox.ScrollAlwaysVisible = True
        Me.LogBox.Size = New System.Drawing.Size(711, 238)
        Me.LogBox.TabIndex = 12
        '
        'UpdateForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(721, 473)
        Me.Controls.Add(Me.LogBox)
        Me.Controls.Add(Me.DiagnoseButton)
        Me.Controls.Add(Me.CopyButton)
        Me.Controls.Add(Me.AlertsGroup)
        Me.Controls.Add(Me.CompressFilesButton)
        Me.Controls.Add(Me.HintLabel)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.RunButton)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MyAppUpdate Update"
        Me.AlertsGroup.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RunButton As Button
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents StatusLabel As Label
    Friend WithEvents HintLabel As Label
    Friend WithEvents CompressFilesButton As Button
    Friend WithEvents AlertsGroup As GroupBox
    Friend WithEvents AlertLabelLow As Label
    Friend WithEvents TitleLabel As Label
    Friend WithEvents AlertLabelMid As Label
    Friend WithEvents AlertLabelHigh As Label
    Friend WithEvents CopyButton As Button
    Friend WithEvents CompressDirectoryButton As Button
    Friend WithEvents CompressButton As Button
    Friend WithEvents ExtractButton As Button
    Friend WithEvents DiagnoseButton As Button
    Friend WithEvents LogBox As ListBox
End Class
