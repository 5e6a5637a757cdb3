''' <summary>
''' On load it re-centres over frmUserSelectionGenerator, replacing CenterScreen; e.g. X 100, widths
''' 800 and 345 give Left 328.
''' </summary>
Public Class frmSampleFileFormat

    ' #### Load Event Handler ####' 
    Private Sub frmSampleFileFormat_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' -- Calculate and set the Left property of this form
        Me.Left = CInt(My.Forms.frmUserSelectionGenerator.Location.X + ((My.Forms.frmUserSelectionGenerator.Width - Me.Width) / 2))

        ' -- Calculate and set the Top property of this form
        Me.Top = CInt(My.Forms.frmUserSelectionGenerator.Location.Y + ((My.Forms.frmUserSelectionGenerator.Height - Me.Height) / 2))

    End Sub

End Class
