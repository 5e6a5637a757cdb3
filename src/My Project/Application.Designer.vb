Namespace My

    ' Startup of the Windows Forms application model: frmMain is the main form.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Migration_Utility_V3.frmMain
        End Sub

    End Class

End Namespace
