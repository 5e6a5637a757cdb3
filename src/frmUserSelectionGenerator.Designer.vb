<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserSelectionGenerator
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserSelectionGenerator))
        Me.lnkFileGeneratorViewSample = New System.Windows.Forms.LinkLabel
        Me.btnFileGeneratorOpenFile = New System.Windows.Forms.Button
        Me.btnFileGeneratorGenerate = New System.Windows.Forms.Button
        Me.sfdFileOutput = New System.Windows.Forms.SaveFileDialog
        Me.lblFileGeneratorFileInputHeading = New System.Windows.Forms.Label
        Me.ofdInputFile = New System.Windows.Forms.OpenFileDialog
        Me.gbxUSGInput = New System.Windows.Forms.GroupBox
        Me.lblFileGeneratorOpenPath = New System.Windows.Forms.Label
        Me.gbxUSGOutput = New System.Windows.Forms.GroupBox
        Me.lblFileGeneratorSavePath = New System.Windows.Forms.Label
        Me.btnFileGeneratorSaveFile = New System.Windows.Forms.Button
        Me.pbrUserListFileGen = New System.Windows.Forms.ProgressBar
        Me.lblUserListFileGenStatus = New System.Windows.Forms.Label
        Me.bgwUserListFileGen = New System.ComponentModel.BackgroundWorker
        Me.rbnFileGeneratorAllUsers = New System.Windows.Forms.RadioButton
        Me.rbnFileGeneratorUserFromFile = New System.Windows.Forms.RadioButton
        Me.gbxUSGInput.SuspendLayout()
        Me.gbxUSGOutput.SuspendLayout()
        Me.SuspendLayout()
        '
        'lnkFileGeneratorViewSample
        '
        Me.lnkFileGeneratorViewSample.AutoSize = True
        Me.lnkFileGeneratorViewSample.Location = New System.Drawing.Point(144, 37)
        Me.lnkFileGeneratorViewSample.Name = "lnkFileGeneratorViewSample"
        Me.lnkFileGeneratorViewSample.Size = New System.Drawing.Size(122, 13)
        Me.lnkFileGeneratorViewSample.TabIndex = 7
        Me.lnkFileGeneratorViewSample.TabStop = True
        Me.lnkFileGeneratorViewSample.Text = "View Sample File Format"
        '
        'btnFileGeneratorOpenFile
        '
        Me.btnFileGeneratorOpenFile.Location = New System.Drawing.Point(6, 15)
        Me.btnFileGeneratorOpenFile.Name = "btnFileGeneratorOpenFile"
        Me.btnFileGeneratorOpenFile.Size = New System.Drawing.Size(97, 23)
        Me.btnFileGeneratorOpenFile.TabIndex = 2
        Me.btnFileGeneratorOpenFile.Text = "Open Input File..."
        Me.btnFileGeneratorOpenFile.UseVisualStyleBackColor = True
        '
        'btnFileGeneratorGenerate
        '
        Me.btnFileGeneratorGenerate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFileGeneratorGenerate.ForeColor = System.Drawing.SystemColors.Desktop
        Me.btnFileGeneratorGenerate.Location = New System.Drawing.Point(14, 168)
        Me.btnFileGeneratorGenerate.Name = "btnFileGeneratorGenerate"
        Me.btnFileGeneratorGenerate.Size = New System.Drawing.Size(175, 23)
        Me.btnFileGeneratorGenerate.TabIndex = 31
        Me.btnFileGeneratorGenerate.Text = "Generate User List File"
        Me.btnFileGeneratorGenerate.UseVisualStyleBackColor = True
        '
        'lblFileGeneratorFileInputHeading
        '
        Me.lblFileGeneratorFileInputHeading.AutoSize = True
        Me.lblFileGeneratorFileInputHeading.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileGeneratorFileInputHeading.Location = New System.Drawing.Point(57, 16)
        Me.lblFileGeneratorFileInputHeading.Name = "lblFileGeneratorFileInputHeading"
        Me.lblFileGeneratorFileInputHeading.Size = New System.Drawing.Size(0, 15)
        Me.lblFileGeneratorFileInputHeading.TabIndex = 35
        '
        'ofdInputFile
        '
        Me.ofdInputFile.FileName = "OpenFileDialog1"
        '
        'gbxUSGInput
        '
        Me.gbxUSGInput.Controls.Add(Me.lblFileGeneratorOpenPath)
        Me.gbxUSGInput.Controls.Add(Me.btnFileGeneratorOpenFile)
        Me.gbxUSGInput.Controls.Add(Me.lblFileGeneratorFileInputHeading)
        Me.gbxUSGInput.Location = New System.Drawing.Point(14, 58)
        Me.gbxUSGInput.Name = "gbxUSGInput"
        Me.gbxUSGInput.Size = New System.Drawing.Size(233, 105)
        Me.gbxUSGInput.TabIndex = 38
        Me.gbxUSGInput.TabStop = False
        Me.gbxUSGInput.Text = "File Input"
        '
        'lblFileGeneratorOpenPath
        '
        Me.lblFileGeneratorOpenPath.AutoSize = True
        Me.lblFileGeneratorOpenPath.Location = New System.Drawing.Point(6, 45)
        Me.lblFileGeneratorOpenPath.MaximumSize = New System.Drawing.Size(225, 58)
        Me.lblFileGeneratorOpenPath.Name = "lblFileGeneratorOpenPath"
        Me.lblFileGeneratorOpenPath.Size = New System.Drawing.Size(0, 13)
        Me.lblFileGeneratorOpenPath.TabIndex = 36
        '
        'gbxUSGOutput
        '
        Me.gbxUSGOutput.Controls.Add(Me.lblFileGeneratorSavePath)
        Me.gbxUSGOutput.Controls.Add(Me.btnFileGeneratorSaveFile)
        Me.gbxUSGOutput.Location = New System.Drawing.Point(253, 58)
        Me.gbxUSGOutput.Name = "gbxUSGOutput"
        Me.gbxUSGOutput.Size = New System.Drawing.Size(233, 105)
        Me.gbxUSGOutput.TabIndex = 39
        Me.gbxUSGOutput.TabStop = False
        Me.gbxUSGOutput.Text = "File Output"
        '
        'lblFileGeneratorSavePath
        '
        Me.lblFileGeneratorSavePath.AutoSize = True
        Me.lblFileGeneratorSavePath.Location = New System.Drawing.Point(6, 45)
        Me.lblFileGeneratorSavePath.MaximumSize = New System.Drawing.Size(225, 58)
        Me.lblFileGeneratorSavePath.Name = "lblFileGeneratorSavePath"
        Me.lblFileGeneratorSavePath.Size = New System.Drawing.Size(0, 13)
        Me.lblFileGeneratorSavePath.TabIndex = 37
        '
        'btnFileGeneratorSaveFile
        '
        Me.btnFileGeneratorSaveFile.Location = New System.Drawing.Point(6, 15)
        Me.btnFileGeneratorSaveFile.Name = "btnFileGeneratorSaveFile"
        Me.btnFileGeneratorSaveFile.Size = New System.Drawing.Size(97, 23)
        Me.btnFileGeneratorSaveFile.TabIndex = 2
        Me.btnFileGeneratorSaveFile.Text = "Save As..."
        Me.btnFileGeneratorSaveFile.UseVisualStyleBackColor = True
        '
        'pbrUserListFileGen
        '
        Me.pbrUserListFileGen.Location = New System.Drawing.Point(195, 168)
        Me.pbrUserListFileGen.Name = "pbrUserListFileGen"
        Me.pbrUserListFileGen.Size = New System.Drawing.Size(198, 23)
        Me.pbrUserListFileGen.TabIndex = 40
        '
        'lblUserListFileGenStatus
        '
        Me.lblUserListFileGenStatus.AutoSize = True
        Me.lblUserListFileGenStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblUserListFileGenStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserListFileGenStatus.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblUserListFileGenStatus.Location = New System.Drawing.Point(395, 171)
        Me.lblUserListFileGenStatus.Name = "lblUserListFileGenStatus"
        Me.lblUserListFileGenStatus.Size = New System.Drawing.Size(47, 15)
        Me.lblUserListFileGenStatus.TabIndex = 41
        Me.lblUserListFileGenStatus.Text = "Ready"
        '
        'bgwUserListFileGen
        '
        Me.bgwUserListFileGen.WorkerReportsProgress = True
        Me.bgwUserListFileGen.WorkerSupportsCancellation = True
        '
        'rbnFileGeneratorAllUsers
        '
        Me.rbnFileGeneratorAllUsers.AutoSize = True
        Me.rbnFileGeneratorAllUsers.Location = New System.Drawing.Point(14, 12)
        Me.rbnFileGeneratorAllUsers.Name = "rbnFileGeneratorAllUsers"
        Me.rbnFileGeneratorAllUsers.Size = New System.Drawing.Size(66, 17)
        Me.rbnFileGeneratorAllUsers.TabIndex = 29
        Me.rbnFileGeneratorAllUsers.Text = "All Users"
        Me.rbnFileGeneratorAllUsers.UseVisualStyleBackColor = True
        '
        'rbnFileGeneratorUserFromFile
        '
        Me.rbnFileGeneratorUserFromFile.AutoSize = True
        Me.rbnFileGeneratorUserFromFile.Checked = True
        Me.rbnFileGeneratorUserFromFile.Location = New System.Drawing.Point(14, 35)
        Me.rbnFileGeneratorUserFromFile.Name = "rbnFileGeneratorUserFromFile"
        Me.rbnFileGeneratorUserFromFile.Size = New System.Drawing.Size(124, 17)
        Me.rbnFileGeneratorUserFromFile.TabIndex = 30
        Me.rbnFileGeneratorUserFromFile.TabStop = True
        Me.rbnFileGeneratorUserFromFile.Text = "Users from Input File:"
        Me.rbnFileGeneratorUserFromFile.UseVisualStyleBackColor = True
        '
        'frmUserSelectionGenerator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(492, 193)
        Me.Controls.Add(Me.lblUserListFileGenStatus)
        Me.Controls.Add(Me.pbrUserListFileGen)
        Me.Controls.Add(Me.gbxUSGOutput)
        Me.Controls.Add(Me.gbxUSGInput)
        Me.Controls.Add(Me.btnFileGeneratorGenerate)
        Me.Controls.Add(Me.rbnFileGeneratorUserFromFile)
        Me.Controls.Add(Me.lnkFileGeneratorViewSample)
        Me.Controls.Add(Me.rbnFileGeneratorAllUsers)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUserSelectionGenerator"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "User Selection File Generator"
        Me.gbxUSGInput.ResumeLayout(False)
        Me.gbxUSGInput.PerformLayout()
        Me.gbxUSGOutput.ResumeLayout(False)
        Me.gbxUSGOutput.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lnkFileGeneratorViewSample As System.Windows.Forms.LinkLabel
    Friend WithEvents btnFileGeneratorOpenFile As System.Windows.Forms.Button
    Friend WithEvents btnFileGeneratorGenerate As System.Windows.Forms.Button
    Friend WithEvents sfdFileOutput As System.Windows.Forms.SaveFileDialog
    Friend WithEvents lblFileGeneratorFileInputHeading As System.Windows.Forms.Label
    Friend WithEvents ofdInputFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents gbxUSGInput As System.Windows.Forms.GroupBox
    Friend WithEvents gbxUSGOutput As System.Windows.Forms.GroupBox
    Friend WithEvents btnFileGeneratorSaveFile As System.Windows.Forms.Button
    Friend WithEvents pbrUserListFileGen As System.Windows.Forms.ProgressBar
    Friend WithEvents lblUserListFileGenStatus As System.Windows.Forms.Label
    Friend WithEvents lblFileGeneratorOpenPath As System.Windows.Forms.Label
    Friend WithEvents lblFileGeneratorSavePath As System.Windows.Forms.Label
    Friend WithEvents bgwUserListFileGen As System.ComponentModel.BackgroundWorker
    Friend WithEvents rbnFileGeneratorAllUsers As System.Windows.Forms.RadioButton
    Friend WithEvents rbnFileGeneratorUserFromFile As System.Windows.Forms.RadioButton
End Class
