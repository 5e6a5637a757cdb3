<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSampleFileFormat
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSampleFileFormat))
        Me.rtbxSampleFileFormat = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'rtbxSampleFileFormat
        '
        Me.rtbxSampleFileFormat.Location = New System.Drawing.Point(12, 12)
        Me.rtbxSampleFileFormat.Name = "rtbxSampleFileFormat"
        Me.rtbxSampleFileFormat.Size = New System.Drawing.Size(305, 229)
        Me.rtbxSampleFileFormat.TabIndex = 0
        Me.rtbxSampleFileFormat.Text = "sip:testUser@corp.example" & Global.Microsoft.VisualBasic.ChrW(10) & "DN: OU=Sales,OU=Departments,DC=corp,DC=example" & Global.Microsoft.VisualBasic.ChrW(10) & "DN: OU=Marketing,OU=Departments,DC=corp,DC=local" &
            "" & Global.Microsoft.VisualBasic.ChrW(10) & "sip:otherUser@corp.example" & Global.Microsoft.VisualBasic.ChrW(10) & "sip:anotherUser@corp.example"
        '
        'frmSampleFileFormat
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(329, 273)
        Me.Controls.Add(Me.rtbxSampleFileFormat)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSampleFileFormat"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sample File Format"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rtbxSampleFileFormat As System.Windows.Forms.RichTextBox
End Class
