Public Class frmUserSelectionGenerator

#Region "Event Handlers"

#Region "Link Handlers"
    Private Sub lnkFileGeneratorViewSample_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkFileGeneratorViewSample.LinkClicked
        frmSampleFileFormat.Show()
    End Sub
#End Region

#Region "Button Handlers"
    Private Sub btnFileGeneratorGenerate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileGeneratorGenerate.Click
        Logger.EnterMethod()

        'Validate 
        Dim isInputOK As Boolean = True

        'If Server Version, Server Type AND LDIF Info have not been specified, display a warning and exit
        If Not isUSGeneratorInfoPresent() Then
            isInputOK = False
            MsgBox(Constants.MSGBOX_USFG_MISSING_PARAMS, MsgBoxStyle.Information)
            Me.Close()
        End If

        'If the Input/Output file paths have not been specified, display a warning
        If isUSGeneratorInfoPresent() And Not isUSGeneratorFilePathsSet() Then
            isInputOK = False
            MsgBox(Constants.MSGBOX_USFG_INVALID_FILE_NAMES, MsgBoxStyle.Information)
        End If

        Logger.LogDebug("btnFileGeneratorGenerate_Click:Configuration valid.  About to generate user list file.")

        If isInputOK Then

            'Handle state & background worker appropriately
            'If the user wants to Generate a user list, jump into the BGW
            If btnFileGeneratorGenerate.Text = Constants.GENERATE_USER_LIST_BUTTON_TITLE Then
                'Do some basic checks to ensure that the state of the app is ok to process
                If Not bgwUserListFileGen.IsBusy Then
                    'Build & pass args to the _DoWork() method
                    Dim genArgs(4) As String
                    genArgs(0) = frmMain.cbxServerType.SelectedIndex
                    genArgs(1) = frmMain.tbxLDAPServer.Text
                    genArgs(2) = rbnFileGeneratorAllUsers.Checked
                    genArgs(3) = ofdInputFile.FileName
                    genArgs(4) = sfdFileOutput.FileName

                    Logger.LogInfo("btnFileGeneratorGenerate_Click:Creating User List file with args: " & _
                                   frmMain.cbxServerType.SelectedIndex.ToString & frmMain.tbxLDAPServer.Text & _
                                   rbnFileGeneratorAllUsers.Checked.ToString & ofdInputFile.FileName & _
                                   sfdFileOutput.FileName)

                    bgwUserListFileGen.RunWorkerAsync(genArgs)
                    'Change visual attributes of button to ensure user can abort as soon as it starts
                    btnFileGeneratorGenerate.FlatStyle = Windows.Forms.FlatStyle.Flat
                    ' The caption doubles as the run state. The check above compares it to
                    ' GENERATE_USER_LIST_BUTTON_TITLE to choose between start and abort, and
                    ' RunWorkerCompleted restores it.
                    btnFileGeneratorGenerate.Text = Constants.JOB_ABORT_NOW
                    lblUserListFileGenStatus.Text = Constants.JOB_IN_PROGRESS
                    'Disable form controls to avoid user complexities
                    ToggleULGFormControls(False)
                End If
            Else
                'Cancel the BackgroundWorker
                bgwUserListFileGen.CancelAsync()
                ' CancelAsync only asks the worker to stop. The button and controls are reset in
                ' RunWorkerCompleted once the worker has actually finished.
                Logger.LogInfo("btnFileGeneratorGenerate_Click:Cancelled user list file generation.")
            End If

        End If

        Logger.ExitMethod()
    End Sub

    Private Function isUSGeneratorInfoPresent() As Boolean
        If String.IsNullOrEmpty(frmMain.cbxServerType.SelectedItem) Or _
           String.IsNullOrEmpty(frmMain.tbxLDAPServer.Text) Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Function isUSGeneratorFilePathsSet() As Boolean
        ' In All Users mode the open-path label holds a fixed notice, so this check passes without
        ' an input file.
        If String.IsNullOrEmpty(lblFileGeneratorOpenPath.Text) Or _
           String.IsNullOrEmpty(lblFileGeneratorSavePath.Text) Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub frmUserSelectionGenerator_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Dividing with / gives a Double that is rounded on assignment. For example, frmMain at
        ' X=100 and 800 wide with this form 508 wide gives Left = 100 + 146 = 246.
        Me.Left = frmMain.Location.X + ((frmMain.Width - Me.Width) / 2)
        Me.Top = frmMain.Location.Y + ((frmMain.Height - Me.Height) / 2)

    End Sub

    Private Sub btnFileGeneratorOpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileGeneratorOpenFile.Click
        'Load the input file
        ofdInputFile.Filter = "txt files (*.txt) | *.txt"
        ofdInputFile.FilterIndex = 1
        ofdInputFile.InitialDirectory = Environment.CurrentDirectory
        ofdInputFile.RestoreDirectory = True
        ofdInputFile.FileName = ""
        ofdInputFile.ShowDialog()
        ' FileName was cleared before the dialog opened, so cancelling leaves this label empty and
        ' blocks generation.
        lblFileGeneratorOpenPath.Text = ofdInputFile.FileName
        Logger.LogDebug("btnFileGeneratorOpenFile_Click:Loaded file with path: " & lblFileGeneratorOpenPath.Text)
    End Sub

    Private Sub btnFileGeneratorSaveFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileGeneratorSaveFile.Click
        'Set the output file path
        sfdFileOutput.Filter = "txt files (*.txt) | *.txt"
        sfdFileOutput.FilterIndex = 1
        sfdFileOutput.InitialDirectory = Environment.CurrentDirectory
        sfdFileOutput.RestoreDirectory = True
        If sfdFileOutput.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'Set the Save path and allow the user to create their own filename
            Dim filestream As System.IO.Stream = sfdFileOutput.OpenFile
            If filestream IsNot Nothing Then
                filestream.Close()
            End If
            lblFileGeneratorSavePath.Text = sfdFileOutput.FileName
        End If
        Logger.LogDebug("btnFileGeneratorSaveFile_Click:Set output file path: " & lblFileGeneratorSavePath.Text)
    End Sub

#End Region

#Region "User List File Generator (ULG) BackgroundWorker methods"

    ''' <summary>
    ''' This method does the hard work, and MUST be thread-safe, since it's being run in a separate
    ''' thread to the main app UI/message pump.
    ''' </summary>
    ''' <param name="sender">This is the (thread-safe) calling object, responsible for coordinating this thread</param>
    ''' <param name="e">Event args for the BGW, passed from the main app thread.  
    ''' Args are:
    '''     0. Server type enumerator-index
    '''     1. LDAP hostname
    '''     2. Sync type (TRUE = ALL Users, FALSE = Users from File)
    '''     3. User Input File path
    '''     4. User Output File path</param>
    ''' <remarks></remarks>
    Private Sub bgwUserListFileGen_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwUserListFileGen.DoWork
        Logger.EnterMethod()
        Dim isNTServer As Boolean = False
        Dim isNTSync As Boolean = False

        'Thread operation
        'Assign arguments to a local structure for ease of use
        Dim args() As String = e.Argument
        Dim serverTypeIndex As Integer = args(0)
        Dim ldapHostname As String = args(1)
        ' The arguments arrive as strings, for example "True" or "2", and are converted back here
        ' by implicit VB conversion.
        Dim userSelectToggle As Boolean = args(2)
        Dim userInputPath As String = args(3)
        Dim userOutputPath As String = args(4)

        ' Exactly one of isNTServer and isNTSync ends up True. Lync 2010 and Lync 2013 set the
        ' first, and every other index sets the second.
        If serverTypeIndex = Constants.ServerType.Lync2010 Or serverTypeIndex = Constants.ServerType.Lync2013 Then
            isNTServer = True
        Else
            ' Connecting to eDir
            serverTypeIndex = 4
            isNTSync = True
        End If
        'Call the File Generator
        Dim userSelectionGenerator As New UserListFileGenerator
        ' The completion handler reads e.Result as the user count, so the result must be set
        ' through the e passed to this call.
        userSelectionGenerator.generateFile(isNTServer, isNTSync, userSelectToggle, userInputPath, userOutputPath, ldapHostname, Me.bgwUserListFileGen, e)
        Logger.ExitMethod()
    End Sub

    Private Sub bgwUserListFileGen_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgwUserListFileGen.ProgressChanged
        ' ProgressPercentage must stay within the bar's 0 to 100 range, or setting Value throws.
        pbrUserListFileGen.Value = e.ProgressPercentage
    End Sub

    Private Sub bgwUserListFileGen_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwUserListFileGen.RunWorkerCompleted
        Logger.EnterMethod()

        'Reenable relevant controls
        ToggleULGFormControls(True)
        btnFileGeneratorGenerate.FlatStyle = Windows.Forms.FlatStyle.Standard
        btnFileGeneratorGenerate.Text = Constants.GENERATE_USER_LIST_BUTTON_TITLE

        ' Cancelled is tested before Error, and Result is read only in the success branch. Reading
        ' Result after a cancel or an error throws.
        If e.Cancelled Then
            lblUserListFileGenStatus.Text = Constants.JOB_STATUS_CANCELLED
            pbrUserListFileGen.Value = 0
            Logger.LogInfo("bgwUserListFileGen_RunWorkerCompleted:User List file generation cancelled.")
            'Reset the output path
            lblFileGeneratorSavePath.Text = ""
        ElseIf e.Error IsNot Nothing Then
            lblUserListFileGenStatus.Text = Constants.JOB_STATUS_ERROR
            lblFileGeneratorSavePath.Text = ""
            Logger.LogError("bgwUserListFileGen_RunWorkerCompleted:Encountered an error while generating User List File. " & e.Error.Message)
        Else
            lblUserListFileGenStatus.Text = Constants.JOB_STATUS_DONE
            'Pass the generated file path back to frmMain
            frmMain.lblUserSelectFilePath.Text = lblFileGeneratorSavePath.Text
            Logger.LogInfo("bgwUserListFileGen_RunWorkerCompleted:Successfully generated User List file: " & lblFileGeneratorSavePath.Text)
            'Pass the Number of users back to frmMain, to keep track of the migration...
            frmMain.lblUserSelectionFoundValue.Text = CStr(CInt(e.Result))
            'Reset the output path
            lblFileGeneratorSavePath.Text = ""
        End If

        Logger.ExitMethod()

    End Sub
#End Region

    Private Sub lblFileGeneratorSavePath_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFileGeneratorSavePath.TextChanged
        ' This resets the bar and status only when a new output path is set. It does not run when
        ' the path is cleared after a run.
        If Not lblFileGeneratorSavePath.Text = "" Then
            pbrUserListFileGen.Value = 0
            lblUserListFileGenStatus.Text = Constants.JOB_STATUS_READY
        End If
    End Sub

    Private Sub ToggleULGFormControls(ByVal enabled As Boolean)
        gbxUSGInput.Enabled = enabled
        gbxUSGOutput.Enabled = enabled
        ' Disabling frmMain stops the server settings from being edited during a run. This form
        ' stays enabled so the Abort button still works.
        frmMain.Enabled = enabled
    End Sub

    Private Sub rbnFileGeneratorAllUsers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnFileGeneratorAllUsers.CheckedChanged
        'All Users specified.  Toggle input control & indicate File input not required
        gbxUSGInput.Enabled = False
        lnkFileGeneratorViewSample.Enabled = False
        lblFileGeneratorOpenPath.Text = Constants.ALL_USERS_NO_INPUT_FILE_REQUIRED
    End Sub

    Private Sub rbnFileGeneratorUserFromFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnFileGeneratorUserFromFile.CheckedChanged
        gbxUSGInput.Enabled = True
        lnkFileGeneratorViewSample.Enabled = True
        lblFileGeneratorOpenPath.Text = ""
    End Sub

#End Region

End Class
