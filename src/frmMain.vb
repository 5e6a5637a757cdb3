Imports System.IO
Imports Migration_Utility_V3.Constants

Public Class frmMain

    ''' <summary>
    ''' Set when a job starts and cleared only by ResetForm. While True,
    ''' tclUserMigration_Deselecting blocks switching tabs.
    ''' </summary>
    Private migrationJobInProgress As Boolean = False

    ''' <summary>
    ''' The counters the last job left in its DoWorkEventArgs.Result. RunWorkerCompletedEventArgs.Result
    ''' throws when the job was cancelled, so the completion handlers read them from here.
    ''' </summary>
    Private lastJobResult As SummaryCounters = Nothing

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' Populate the Combo Boxes.
        cbxServerType.DataSource = System.Enum.GetValues(GetType(Constants.ServerType))
        ' The lists follow Enum.GetValues order, and the rest of the form compares the resulting
        ' indexes with the enum members.
        cbxServerEdition.DataSource = System.Enum.GetValues(GetType(Constants.ServerEdition))

        ' Set the selected index to -1 , which will show a blank line in the combo box.
        cbxServerType.SelectedIndex = -1
        ' Index -1 leaves both boxes blank until the user chooses, so isFormCompleted stays False.
        ' The SelectedIndexChanged handlers are wired with Handles, so these assignments can
        ' already run UpdateUIForSelectedVersion.
        cbxServerEdition.SelectedIndex = -1

    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click

        frmAbout.Show()

    End Sub

    Private Sub btnUserSelectLoadExisting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUserSelectLoadExisting.Click

        ' Setup the openfiledialog object & filtering parameters.
        ofdLoadUserList.Filter = "txt files (*.txt) | *.txt"
        ofdLoadUserList.FilterIndex = 1
        ofdLoadUserList.InitialDirectory = System.Environment.CurrentDirectory
        ' RestoreDirectory puts the process current directory back after the dialog, so each open
        ' starts from the same folder.
        ofdLoadUserList.RestoreDirectory = True
        ' Clears the designer's default file name so the dialog opens with an empty name box.
        ofdLoadUserList.FileName = ""

        ' Show the openfiledialog for the user to choose a file.
        If ofdLoadUserList.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' If chosen, set the file path.
            lblUserSelectFilePath.Font = New Font(lblUserSelectFilePath.Font.Name, 8, FontStyle.Regular)
            lblUserSelectFilePath.ForeColor = Color.Black
            ' Setting Text raises lblUserSelectFilePath_TextChanged, which decides again whether
            ' the migration group box is enabled. The count written on the following line is the
            ' value GenerateJobConfig later parses as the user count.
            lblUserSelectFilePath.Text = ofdLoadUserList.FileName

            ' Set the number of users read from the chosen user list file.
            lblUserSelectionFoundValue.Text = Utils.ReadUsersFromFile(lblUserSelectFilePath.Text).Count

        Else
            ' If there was an error with loading the file, reset the label value.
            lblUserSelectFilePath.Text = Constants.USER_LIST_NOT_LOADED
            lblUserSelectFilePath.Font = New Font(lblUserSelectFilePath.Font.Name, 10, FontStyle.Bold)
            lblUserSelectFilePath.ForeColor = Color.Red
        End If

        ' Logs either the chosen path or the not-loaded text.
        Logger.LogInfo("btnUserSelectLoadExisting_Click: Using user list file: " & lblUserSelectFilePath.Text)

    End Sub

    Private Sub btnDeleteDataAddFE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteDataDBAddFE.Click


        ' Rejects empty text and any name already in either list, so one instance cannot be both
        ' front-end and back-end. Matching is exact and case-sensitive. The box is cleared on both
        ' paths.
        If tbxDeleteDataDBInstanceFE.Text <> "" And Not lbxDeleteDataDBInstancesFE.Items.Contains(tbxDeleteDataDBInstanceFE.Text) And Not lbxDeleteDataDBInstancesBE.Items.Contains(tbxDeleteDataDBInstanceFE.Text) Then
            Logger.LogDebug("btnDeleteDataAddFE_Click(): Added:" & tbxDeleteDataDBInstanceFE.Text)
            ' Inserting at 0 keeps the newest entry on top.
            lbxDeleteDataDBInstancesFE.Items.Insert(0, tbxDeleteDataDBInstanceFE.Text)
            tbxDeleteDataDBInstanceFE.Text = ""
        Else
            MsgBox(Constants.MSGBOX_INVALID_DBINSTANCE, MsgBoxStyle.Information)
            tbxDeleteDataDBInstanceFE.Text = ""
        End If


    End Sub

    Private Sub btnDeleteDataRemoveFE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteDataDBRemoveFE.Click

        Logger.LogDebug("btnDeleteDataRemoveFE_Click(): Removed:" & lbxDeleteDataDBInstancesFE.SelectedItem)
        lbxDeleteDataDBInstancesFE.Items.Remove(lbxDeleteDataDBInstancesFE.SelectedItem)

    End Sub

    Private Sub btnDeleteDataDBAddBE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteDataDBAddBE.Click

        ' Same rule as the front-end add, checking both lists.
        If tbxDeleteDataDBInstanceBE.Text <> "" And Not lbxDeleteDataDBInstancesFE.Items.Contains(tbxDeleteDataDBInstanceBE.Text) And Not lbxDeleteDataDBInstancesBE.Items.Contains(tbxDeleteDataDBInstanceBE.Text) Then
            Logger.LogDebug("btnDeleteDataDBAddBE_Click:Adding the DB Instance: " & tbxDeleteDataDBInstanceBE.Text)
            lbxDeleteDataDBInstancesBE.Items.Insert(0, tbxDeleteDataDBInstanceBE.Text)
            tbxDeleteDataDBInstanceBE.Text = ""
        Else
            MsgBox(Constants.MSGBOX_INVALID_DBINSTANCE, MsgBoxStyle.Information)
            tbxDeleteDataDBInstanceBE.Text = ""
        End If


    End Sub

    Private Sub btnDeleteDataDBRemoveBE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteDataDBRemoveBE.Click
        Logger.LogDebug("btnDeleteDataDBRemoveBE_Click(): Removed:" & lbxDeleteDataDBInstancesBE.SelectedItem)
        lbxDeleteDataDBInstancesBE.Items.Remove(lbxDeleteDataDBInstancesBE.SelectedItem)
    End Sub

    Private Sub rbnUserSelectNew_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        btnUserSelectLoadExisting.Enabled = False
    End Sub

    Private Sub rbnUserSelectExisting_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        btnUserSelectLoadExisting.Enabled = True
    End Sub

    Private Sub btnUserSelectGenerateNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Show the form.
        frmUserSelectionGenerator.Show()

    End Sub

    Private Sub btnExportContactLists_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportContactLists.Click
        ' Fire off the export task in a background worker thread;
        Logger.EnterMethod()

        Dim theJobConfig As JobConfiguration = Nothing
        ' The configuration is built on every click, including the abort click, where it is only
        ' logged.
        theJobConfig = GenerateJobConfig(Constants.JobType.Export)
        Logger.LogInfo("btnExportContactLists_Click:Using Job Configuration: " & theJobConfig.ToString())

        ' Check if the user has selected an Export DB Instance name.
        If (tbxExportDBInstance.Text <> "" And tbxExportDBInstance.Text.Contains("\")) Or theJobConfig.getTheServerType() = Constants.ServerType.LCS2005 Or theJobConfig.getTheServerType() = Constants.ServerType.OCS2007R2 Then
            ' The button text doubles as the job state. The idle text starts a job and any other
            ' text, such as "Abort Now", requests cancellation. ResetForm must restore exactly
            ' this string. CancelAsync only sets CancellationPending; the processor has to notice
            ' it, and the form returns to idle in RunWorkerCompleted.
            If btnExportContactLists.Text = Constants.EXPORT_CONTACT_LIST_BUTTON_TITLE Then

                ' Change the Start/Cancel button to act like a cancel button.
                ' First check the thread is not busy (this should never happpen).
                If Not bgwMigrationJob.IsBusy Then

                    ' Kick off the contact export worker asynchronously.  At the end of this function the UI remains responsive.
                    bgwMigrationJob.RunWorkerAsync(theJobConfig)

                    ' Change the UI to remove the user ability to restart the job until the current one is finished.
                    btnExportContactLists.FlatStyle = FlatStyle.Flat
                    btnExportContactLists.Text = Constants.JOB_ABORT_NOW
                    lblJobStatus.Text = Constants.JOB_IN_PROGRESS
                    pbrExportContacts.Value = 0

                    migrationJobInProgress = True
                    ToggelMainFormControls(False)
                    Logger.LogInfo("btnExportContactLists_Click:Sent Job to be processed.")
                End If

            Else
                ' Request that the Export process be cancelled.
                bgwMigrationJob.CancelAsync()
                Logger.LogInfo("btnExportContactLists_Click:Requested that the Job should be cancelled.")
            End If
        Else
            MsgBox(Constants.MSGBOX_ENTER_VALID_DBINSTANCE, MsgBoxStyle.Information)
            Logger.LogDebug("btnExportContactLists_Click:Incorrect DB Instance given. Not going to kick off Export Job.")
        End If

        Logger.ExitMethod()
    End Sub

    Private Sub btnDisableUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisableUsers.Click
        ' Kick off disable users process.
        Logger.EnterMethod()

        Dim theJobConfig As JobConfiguration = Nothing
        theJobConfig = GenerateJobConfig(Constants.JobType.Disable)
        Logger.LogInfo("btnDisableUsers_Click:Using Job Configuration: " & theJobConfig.ToString())

        If btnDisableUsers.Text = Constants.DISABLE_USERS_BUTTON_TITLE Then

            ' Change the Start/Cancel button to act like a cancel button.
            ' First check the thread is not busy (this should never happpen).
            If Not bgwMigrationJob.IsBusy Then

                ' Kick off the worker asynchronously.  At the end of this function the UI remains responsive.
                bgwMigrationJob.RunWorkerAsync(theJobConfig)

                ' Change the UI to remove the user ability to restart the job until the current one is finished.
                btnDisableUsers.FlatStyle = FlatStyle.Flat
                btnDisableUsers.Text = Constants.JOB_ABORT_NOW
                lblJobStatus.Text = Constants.JOB_IN_PROGRESS
                pbrDisableUsers.Value = 0

                migrationJobInProgress = True
                ToggelMainFormControls(False)
                Logger.LogInfo("btnDisableUsers_Click:Sent Job to be processed.")
            End If

        Else
            ' Request that the Disable process be cancelled.
            bgwMigrationJob.CancelAsync()
            Logger.LogInfo("btnDisableUsers_Click:Requested that the Job should be cancelled.")
        End If

        Logger.ExitMethod()
    End Sub

    Private Sub btnDeleteDataValidateUsersDisabled_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteDataValidateUsersDisabled.Click
        Logger.EnterMethod()

        Dim theJobConfig As JobConfiguration = Nothing
        theJobConfig = GenerateJobConfig(JobType.Validate)
        Logger.LogInfo("btnDeleteDataValidateUsersDisabled_Click:Using Job Configuration: " & theJobConfig.ToString())

        ' Only visible instance lists are checked. There is no cancel branch: while the job runs
        ' the button reads "Running", and further clicks are ignored by the IsBusy check.
        If isValidDeleteTabData() Then


            ' Kick off validation process.
            If Not bgwMigrationJob.IsBusy Then

                ' Start the thread.
                bgwMigrationJob.RunWorkerAsync(theJobConfig)

                ' Change the UI to remove the user ability to restart the job until the current one is finished.
                btnDeleteDataValidateUsersDisabled.FlatStyle = FlatStyle.Flat
                btnDeleteDataValidateUsersDisabled.Text = Constants.JOB_IN_PROGRESS
                pbrValidateDisable.Value = 0
                ' Clears the previous result text before a new run.
                lblDeleteDataValidateDisableResult.Text = ""

                ' Disable the other controls once the job starts.
                migrationJobInProgress = True
                ToggelMainFormControls(False)
                Logger.LogInfo("btnDeleteDataValidateUsersDisabled_Click:Sent Job to be processed.")


            End If
        Else
            MsgBox(Constants.MSGBOX_ADD_FE_BE_SERVERS_BELOW, MsgBoxStyle.Information)
            Logger.LogDebug("btnDeleteDataValidateUsersDisabled_Click:Incorrect DB Instances provided. Not going to kick off Validation Job.")
        End If


        Logger.ExitMethod()
    End Sub

    Private Sub btnDeleteData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteData.Click


        ' Kick off delete user data process.
        Logger.EnterMethod()

        Dim theJobConfig As JobConfiguration = Nothing
        theJobConfig = GenerateJobConfig(Constants.JobType.Delete)
        Logger.LogInfo("btnDeleteData_Click:Using Job Configuration: " & theJobConfig.ToString())

        ' Deletion is gated twice. The button is enabled only after validation succeeds or for
        ' Lync 2010 Standard, and every visible instance list must be non-empty.
        If isValidDeleteTabData() Then


            If btnDeleteData.Text = Constants.DELETE_USER_DATA_BUTTON_TITLE Then

                ' Change the Start/Cancel button to act like a cancel button.
                ' First check the thread is not busy (this should never happpen).
                If Not bgwMigrationJob.IsBusy Then

                    bgwMigrationJob.RunWorkerAsync(theJobConfig)


                    ' Change the UI to remove the user ability to restart the job until the current one is finished.
                    btnDeleteData.FlatStyle = FlatStyle.Flat
                    btnDeleteData.Text = Constants.JOB_ABORT_NOW
                    lblJobStatus.Text = Constants.JOB_IN_PROGRESS
                    pbrDeleteData.Value = 0

                    ' Disable the other controls once the job starts.
                    migrationJobInProgress = True
                    ToggelMainFormControls(False)
                    Logger.LogInfo("btnDeleteData_Click:Sent Job to be processed.")

                End If

            Else
                ' Request that the Delete process be cancelled.
                bgwMigrationJob.CancelAsync()
                Logger.LogInfo("btnDeleteData_Click:Requested that the Job should be cancelled.")
            End If
        Else
            MsgBox(Constants.MSGBOX_ADD_FE_BE_SERVERS_ABOVE, MsgBoxStyle.Information)
            Logger.LogDebug("btnDeleteData_Click:Invalid FE/BE DB Instances. Not going to kick off the Delete Job.")
        End If

        Logger.ExitMethod()

    End Sub

    Private Sub bgwMigrationJob_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwMigrationJob.DoWork
        Logger.EnterMethod()

        ' e.Argument is the JobConfiguration given to RunWorkerAsync. This runs on the worker
        ' thread, so it must not touch controls. The processors get the worker and e so they can
        ' report progress, check for cancellation and set e.Result. An exception thrown here
        ' arrives as e.Error in RunWorkerCompleted.
        Dim theJobConfig As JobConfiguration = e.Argument
        Dim theJobType As Constants.JobType = theJobConfig.getTheJob

        Select Case theJobType
            Case Constants.JobType.Export
                Dim theExportProcessor As New ContactExportProcessor()
                ' The export job receives both instance lists, which already include the export
                ' instance added by GenerateJobConfig.
                theExportProcessor.GenerateFile(theJobConfig.getTheServerType, theJobConfig.getTheServerEdition, theJobConfig.getTheLDAPServer, theJobConfig.getTheUserListPath, theJobConfig.getTheUserCount, theJobConfig.getTheFrontEndDbsIns, theJobConfig.getTheBackEndDbsIns, bgwMigrationJob, e)

            Case Constants.JobType.Disable
                Dim theDisableUserProcessor As New DisableUserProcessor()
                ' The disable job is the only one given no front-end or back-end instance lists,
                ' and btnDisableUsers_Click checks no instance names.
                theDisableUserProcessor.DisableUsers(theJobConfig.getTheServerType, theJobConfig.getTheServerEdition, theJobConfig.getTheLDAPServer, theJobConfig.getTheUserListPath, theJobConfig.getTheUserCount, bgwMigrationJob, e)

            Case Constants.JobType.Delete
                Dim theDeleteDataProcessor As New DeleteUserDataProcessor
                theDeleteDataProcessor.DeleteData(theJobConfig.getTheServerType, theJobConfig.getTheServerEdition, theJobConfig.getTheLDAPServer, theJobConfig.getTheUserListPath, theJobConfig.getTheUserCount, theJobConfig.getTheFrontEndDbsIns, theJobConfig.getTheBackEndDbsIns, bgwMigrationJob, e)

            Case Constants.JobType.Validate
                Dim theUserValidateProcessor As New ValidateUserDisabledProcessor
                theUserValidateProcessor.Validate(theJobConfig.getTheServerType, theJobConfig.getTheServerEdition, theJobConfig.getTheLDAPServer, theJobConfig.getTheUserListPath, theJobConfig.getTheUserCount, theJobConfig.getTheFrontEndDbsIns, theJobConfig.getTheBackEndDbsIns, bgwMigrationJob, e)

        End Select
        lastJobResult = e.Result

        Logger.ExitMethod()
    End Sub

    Private Sub bgwMigrationJob_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgwMigrationJob.ProgressChanged
        ' UserState must be the JobType of the running job; any other value, Validate included,
        ' moves the validate bar. ProgressPercentage must stay within 0 to 100, the bars' default
        ' range, or setting Value throws.
        If e.UserState = Constants.JobType.Export Then
            pbrExportContacts.Value = e.ProgressPercentage
        ElseIf e.UserState = Constants.JobType.Disable Then
            pbrDisableUsers.Value = e.ProgressPercentage
        ElseIf e.UserState = Constants.JobType.Delete Then
            pbrDeleteData.Value = e.ProgressPercentage
        Else
            pbrValidateDisable.Value = e.ProgressPercentage
        End If
    End Sub

    Private Sub bgwMigrationJob_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwMigrationJob.RunWorkerCompleted

        Logger.EnterMethod()

        ' Set the job as completed.
        If e.Error Is Nothing Then

            ' The counters are read only inside this branch, as a failed DoWork sets none.
            Dim jobResults As SummaryCounters = lastJobResult
            If jobResults.GetResultType = Constants.JobType.Export Then
                HandleExportComplete(e)
            ElseIf jobResults.GetResultType = Constants.JobType.Disable Then
                HandleDisableComplete(e)
            ElseIf jobResults.GetResultType = Constants.JobType.Delete Then
                HandleDeleteComplete(e)
            ElseIf jobResults.GetResultType = Constants.JobType.Validate Then
                HandleValidateComplete()
            End If
        Else
            ' ResetForm runs before either error branch so the settings and start buttons are
            ' usable again. The validation branch then overrides only the validate button and its
            ' result label.
            ResetForm()
            ' The worker reports that the disabled state has not taken effect yet by throwing an
            ' exception with exactly this message. The comparison is exact and case-sensitive.
            If e.Error.Message = Constants.DISABLE_VALIDATION_FAILED Then
                ' Format the Disable Replication Validate Button Correctly.
                Logger.LogError("bgwMigrationJob_RunWorkerCompleted:Disable replication has not yet completed.  Please wait a few more minutes before running the Delete process..")
                btnDeleteDataValidateUsersDisabled.Text = Constants.VALIDATE_USERS_DISABLED_BUTTON_TITLE
                lblDeleteDataValidateDisableResult.ForeColor = Color.DarkRed
                lblDeleteDataValidateDisableResult.Text = Constants.JOB_STATUS_REPLICATION_NOT_COMPLETE
                btnDeleteDataValidateUsersDisabled.FlatStyle = FlatStyle.Standard

            Else
                lblJobStatus.Text = Constants.JOB_STATUS_ERROR
                Logger.LogError("bgwMigrationJob_RunWorkerCompleted:" & e.Error.Message)
            End If

        End If

        Logger.ExitMethod()

    End Sub

    Private Sub HandleExportComplete(ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Logger.EnterMethod()

        Logger.LogInfo("HandleExportComplete:Contact Export Job completed.")

        ' Add DB Instance name to FE/BE Instances.
        lbxDeleteDataDBInstancesFE.Items.Clear()
        ' Both lists are emptied even when the export was cancelled, so instance names typed on
        ' the Delete tab before the export are lost.
        lbxDeleteDataDBInstancesBE.Items.Clear()
        ' Lync 2010 Enterprise is the one combination whose export instance goes to the back-end
        ' list. GenerateJobConfig applies the same rule, so change both together.
        If tbxExportDBInstance.Text <> "" And cbxServerType.SelectedIndex = Constants.ServerType.Lync2010 And cbxServerEdition.SelectedIndex = Constants.ServerEdition.Enterprise Then
            ' Change the backend list
            lbxDeleteDataDBInstancesBE.Items.Insert(0, tbxExportDBInstance.Text)
        ElseIf tbxExportDBInstance.Text <> "" Then
            ' Change the frontend list.
            lbxDeleteDataDBInstancesFE.Items.Insert(0, tbxExportDBInstance.Text)
        End If

        ResetForm()
        If e.Cancelled Then
            lblJobStatus.Text = Constants.JOB_STATUS_CANCELLED
            pbrExportContacts.Value = 0
        Else
            lblJobStatus.Text = Constants.JOB_STATUS_DONE
        End If

        ' Update UI with counters.
        updateCountersOnUI(lastJobResult)


        ' Log the counters.
        Logger.LogCounters(lastJobResult)

        Logger.ExitMethod()

    End Sub

    Private Sub HandleDisableComplete(ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Logger.EnterMethod()

        Logger.LogInfo("HandleDisableComplete:Disable User Job completed.")

        ResetForm()
        If e.Cancelled Then
            lblJobStatus.Text = Constants.JOB_STATUS_CANCELLED
            pbrDisableUsers.Value = 0
        Else
            lblJobStatus.Text = Constants.JOB_STATUS_DONE
        End If

        ' Display the counters on the UI.
        updateCountersOnUI(lastJobResult)

        ' Log the counters.
        Logger.LogCounters(lastJobResult)
        Logger.ExitMethod()

    End Sub

    Private Sub HandleDeleteComplete(ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)

        Logger.EnterMethod()

        Logger.LogInfo("HandleDeleteComplete:Delete User Data Job completed.")

        ResetForm()
        If e.Cancelled Then
            lblJobStatus.Text = Constants.JOB_STATUS_CANCELLED
            pbrDeleteData.Value = 0
        Else
            lblJobStatus.Text = Constants.JOB_STATUS_DONE
        End If

        ' Update UI with counters.
        updateCountersOnUI(lastJobResult)

        ' Log the counters.
        Logger.LogCounters(lastJobResult)

        Logger.ExitMethod()

    End Sub

    ''' <summary>
    ''' Runs only when the validate job finished without an error. Apart from Lync 2010 Standard in
    ''' UpdateUIForSelectedVersion, this is the only place that enables the delete button. Any later
    ''' type or edition change disables it again.
    ''' </summary>
    Private Sub HandleValidateComplete()
        Logger.EnterMethod()

        Logger.LogInfo("HandleValidateComplete:Vaildate Disable Replication Job completed.")

        ' Format the Disable Replication Validate Button Correctly.

        lblDeleteDataValidateDisableResult.ForeColor = Color.DarkSeaGreen
        lblDeleteDataValidateDisableResult.Font = New Font(lblDeleteDataValidateDisableResult.Font, FontStyle.Bold)
        lblDeleteDataValidateDisableResult.Text = Constants.JOB_STATUS_SUCCESS

        ' Allow the user to click on the delete user data button.
        btnDeleteData.Enabled = True

        ResetForm()

        Logger.ExitMethod()
    End Sub


    Private Sub UserListFileGeneratorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Show the form.
        frmUserSelectionGenerator.Show()
    End Sub

    Private Sub cbxServerType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxServerType.SelectedIndexChanged
        ' Enable the User Migration Group Box if ALL servers settings are configured.
        If isFormCompleted() Then
            gbxUserMigration.Enabled = True
        Else
            gbxUserMigration.Enabled = False
        End If

        UpdateUIForSelectedVersion()
    End Sub

    Private Function isFormCompleted() As Boolean

        ' Nothing, which is index -1, counts as empty here, and any selected value does not. The
        ' not-loaded text must match the one set in btnUserSelectLoadExisting_Click and in the
        ' designer, or a failed load would count as a loaded file.
        If String.IsNullOrEmpty(cbxServerType.SelectedItem) Or _
           String.IsNullOrEmpty(cbxServerEdition.SelectedItem) Or _
           String.IsNullOrEmpty(tbxLDAPServer.Text) Or _
           String.IsNullOrEmpty(lblUserSelectFilePath.Text) Or _
           lblUserSelectFilePath.Text = Constants.USER_LIST_NOT_LOADED _
        Then
            isFormCompleted = False
        Else
            isFormCompleted = True
        End If

    End Function

    Private Sub cbxServerEdition_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxServerEdition.SelectedIndexChanged
        ' Enable the User Migration Group Box if ALL servers settings are configured.
        If isFormCompleted() Then
            gbxUserMigration.Enabled = True
        Else
            gbxUserMigration.Enabled = False
        End If
        UpdateUIForSelectedVersion()
    End Sub

    Private Sub tbxLDAPServer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxLDAPServer.TextChanged
        ' Enable the User Migration Group Box if ALL servers settings are configured.
        If isFormCompleted() Then
            gbxUserMigration.Enabled = True
        Else
            gbxUserMigration.Enabled = False
        End If
    End Sub


    Private Sub lblUserSelectFilePath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblUserSelectFilePath.TextChanged
        ' Enable the User Migration Group Box if ALL servers settings are configured.
        If isFormCompleted() Then
            gbxUserMigration.Enabled = True
        Else
            gbxUserMigration.Enabled = False
        End If
    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Logger.Teardown()

    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
#If DEBUG Then
        ' Release builds blank this label, which the designer fills with the debug warning.
        lblBuildType.Text = "DEBUG BUILD - NOT FOR PRODUCTION USE"
#Else
        lblBuildType.Text = ""
#End If
    End Sub

    Private Sub DEBUGToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DEBUGToolStripMenuItem.Click
        ' Set the Debug Level to DEBUG
        Logger.SetLogLevel(Logger.logLevel.logDebug)
        ' The three log level items act as one choice: each click checks itself and unchecks the
        ' other two.
        INFOToolStripMenuItem.Checked = False
        ERRORToolStripMenuItem.Checked = False
        DEBUGToolStripMenuItem.Checked = True
    End Sub

    Private Sub INFOToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles INFOToolStripMenuItem.Click
        ' Set the Debug level to INFO
        Logger.SetLogLevel(Logger.logLevel.logInfo)
        INFOToolStripMenuItem.Checked = True
        ERRORToolStripMenuItem.Checked = False
        DEBUGToolStripMenuItem.Checked = False
    End Sub

    Private Sub ERRORToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ERRORToolStripMenuItem.Click
        Logger.SetLogLevel(Logger.logLevel.logError)
        INFOToolStripMenuItem.Checked = False
        ERRORToolStripMenuItem.Checked = True
        DEBUGToolStripMenuItem.Checked = False
    End Sub

    ' Enable or disable controls depending on a boolean passed into the function.
    Public Sub ToggelMainFormControls(ByVal enabled As Boolean)

        ' Only the shared settings are disabled. The tab buttons stay enabled so the running job's
        ' button can act as abort. The Delete tab instance lists also stay editable, but a running
        ' job uses the copies made in GenerateJobConfig.
        cbxServerType.Enabled = enabled
        cbxServerEdition.Enabled = enabled
        tbxLDAPServer.Enabled = enabled
        lnkFileGenerator.Enabled = enabled
        ' The generator form's default instance is disabled as well, so it takes no input while a
        ' job runs.
        frmUserSelectionGenerator.Enabled = enabled
        btnUserSelectLoadExisting.Enabled = enabled
        tbxExportDBInstance.Enabled = enabled
    End Sub

    Private Sub tclUserMigration_Deselecting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tclUserMigration.Deselecting
        ' Cancelling Deselecting keeps the running job's tab in front, so its progress bar and
        ' abort button stay visible until ResetForm clears the flag.
        If migrationJobInProgress Then
            e.Cancel = True
        Else
            lblJobStatus.Text = Constants.JOB_STATUS_READY
        End If
    End Sub

    ''' <summary>
    ''' Restores the idle button texts that the click handlers compare against. It leaves
    ''' lblJobStatus, the progress bars, the counters and btnDeleteData.Enabled alone; callers set
    ''' those where needed.
    ''' </summary>
    Private Sub ResetForm()
        ' Change the UI to allow the user to restart this job in case a new MDB is needed for example.
        migrationJobInProgress = False
        ToggelMainFormControls(True)
        btnExportContactLists.Text = Constants.EXPORT_CONTACT_LIST_BUTTON_TITLE
        btnExportContactLists.FlatStyle = FlatStyle.Standard
        btnDisableUsers.Text = Constants.DISABLE_USERS_BUTTON_TITLE
        btnDisableUsers.FlatStyle = FlatStyle.Standard
        btnDeleteData.Text = Constants.DELETE_USER_DATA_BUTTON_TITLE
        btnDeleteData.FlatStyle = FlatStyle.Standard
        btnDeleteDataValidateUsersDisabled.Text = Constants.VALIDATE_USERS_DISABLED_BUTTON_TITLE
        btnDeleteDataValidateUsersDisabled.FlatStyle = FlatStyle.Standard

    End Sub

    ''' <summary>
    ''' Shows, hides and relabels the Delete tab inputs for the selected type and edition. LCS 2005
    ''' and OCS 2007 R2 hide the export instance box. With Standard only the front-end list is
    ''' shown. Otherwise, LCS 2005 and OCS 2007 R2 show only the back-end list, Lync 2010 shows
    ''' both, and anything else, including no selection (-1), shows only the front-end list.
    ''' Visibility matters because isValidDeleteTabData demands entries only in visible lists.
    ''' </summary>
    Private Sub UpdateUIForSelectedVersion()
        ' First work out if the server edition (Std or Ent) is being selected (for LCS 2005).
        ' Deal with the UI with no Standard or Enterprise version (for LCS 2005 only)
        If cbxServerEdition.SelectedIndex = Constants.ServerEdition.Standard Then

            ' Hide the BE tab.
            ToggleDeleteTabUI(False, False)

            ' Pass in Front End = True, and Show = True
            ToggleDeleteTabUI(True, True)


            If cbxServerType.SelectedIndex = Constants.ServerType.LCS2005 Then
                ' We have selected Standard or Enterprise for LCS 2005
                ' Update the Delete Tab UI for LCS.  
                ' Hide the User Name: window, and rename the FE window to "FE Hostname:" to just accept IP address/hostname.
                tbxExportDBInstance.Hide()
                lblExportDBInstance.Hide()
                lblDeleteDataDBInstanceFE.Text = Constants.LABEL_DB_FE_HOST_IP_HEADER
                ttpMain.SetToolTip(tbxDeleteDataDBInstanceFE, Constants.TOOLTIP_DB_FE_HOST_IP_LCS)


                ' Update the Validate User Disabled button configuration.
                btnDeleteDataValidateUsersDisabled.Show()
                pbrValidateDisable.Show()
                lblDeleteDataValidateDisableResult.Show()
                btnDeleteData.Enabled = False

            ElseIf cbxServerType.SelectedIndex = Constants.ServerType.OCS2007R2 Then
                ' We have selected Standard or Enterprise for OCS 2007 R2
                ' Update the Delete Tab UI for OCS.
                tbxExportDBInstance.Hide()
                lblExportDBInstance.Hide()
                lblDeleteDataDBInstanceFE.Text = Constants.LABEL_DB_FE_INSTANCES_HEADER
                ttpMain.SetToolTip(tbxDeleteDataDBInstanceFE, Constants.TOOLTIP_DB_FE_INSTANCES_OCS)


                ' Update the Validate User Disabled button configuration.
                btnDeleteDataValidateUsersDisabled.Show()
                pbrValidateDisable.Show()
                lblDeleteDataValidateDisableResult.Show()
                btnDeleteData.Enabled = False

            ElseIf cbxServerType.SelectedIndex = Constants.ServerType.Lync2010 Then
                ' We have select Standard or Enterprise for Lync 2010
                lblExportDBInstance.Text = Constants.LABEL_EXPORT_DB_FE_INSTANCE_HEADER
                tbxExportDBInstance.Show()
                lblExportDBInstance.Show()

                lblDeleteDataDBInstanceFE.Text = Constants.LABEL_DB_FE_INSTANCES_HEADER
                ttpMain.SetToolTip(tbxDeleteDataDBInstanceFE, Constants.TOOLTIP_DB_FE_INSTANCES_LYNC2010_STD)
                ttpMain.SetToolTip(tbxExportDBInstance, Constants.TOOLTIP_EXPORT_DB_LYNC2010_STD)

                ' Update the Validate User Disabled button configuration.
                btnDeleteDataValidateUsersDisabled.Hide()
                pbrValidateDisable.Hide()
                lblDeleteDataValidateDisableResult.Hide()
                ' Lync 2010 Standard is the only combination that both hides validation and
                ' enables deletion.
                btnDeleteData.Enabled = True

            ElseIf cbxServerType.SelectedIndex = Constants.ServerType.Lync2013 Then
                ' We have select Standard or Enterprise for Lync 2013
                lblExportDBInstance.Text = Constants.LABEL_EXPORT_DB_FE_INSTANCE_HEADER
                tbxExportDBInstance.Show()
                lblExportDBInstance.Show()

                lblDeleteDataDBInstanceFE.Text = Constants.LABEL_DB_FE_INSTANCES_HEADER
                ttpMain.SetToolTip(tbxDeleteDataDBInstanceFE, Constants.TOOLTIP_DB_FE_INSTANCES_LYNC2013)
                ttpMain.SetToolTip(tbxExportDBInstance, Constants.TOOLTIP_EXPORT_DB_LYNC2013)

                ' Update the Validate User Disabled button configuration.
                btnDeleteDataValidateUsersDisabled.Show()
                pbrValidateDisable.Show()
                lblDeleteDataValidateDisableResult.Show()
                btnDeleteData.Enabled = False
            End If

        Else

            ' Update the Delete Tab UI.
            If cbxServerType.SelectedIndex = Constants.ServerType.LCS2005 Then
                ' We have selected Standard or Enterprise for LCS 2005
                ' Update the Delete Tab UI for LCS.  
                ' Hide the User Name: window, and rename the FE window to "FE Hostname:" to just accept IP address/hostname.
                tbxExportDBInstance.Hide()
                lblExportDBInstance.Hide()

                ToggleDeleteTabUI(True, False)
                ToggleDeleteTabUI(False, True)

                lblDeleteDataDBInstanceBE.Text = Constants.LABEL_DB_BE_HOST_IP_HEADER
                ttpMain.SetToolTip(tbxDeleteDataDBInstanceBE, Constants.TOOLTIP_DB_BE_HOST_IP_LCS)

                ' Update the Validate User Disabled button configuration.
                btnDeleteDataValidateUsersDisabled.Show()
                pbrValidateDisable.Show()
                lblDeleteDataValidateDisableResult.Show()
                btnDeleteData.Enabled = False
            ElseIf cbxServerType.SelectedIndex = Constants.ServerType.OCS2007R2 Then
                ' We have selected Standard or Enterprise for OCS 2007 R2
                ' Update the Delete Tab UI for OCS.
                tbxExportDBInstance.Hide()
                lblExportDBInstance.Hide()

                ToggleDeleteTabUI(True, False)
                ToggleDeleteTabUI(False, True)

                lblDeleteDataDBInstanceBE.Text = Constants.LABEL_DB_BE_INSTANCES_HEADER
                ttpMain.SetToolTip(tbxDeleteDataDBInstanceBE, Constants.TOOLTIP_DB_BE_INSTANCES_OCS)

                ' Update the Validate User Disabled button configuration.
                btnDeleteDataValidateUsersDisabled.Show()
                pbrValidateDisable.Show()
                lblDeleteDataValidateDisableResult.Show()
                btnDeleteData.Enabled = False


            ElseIf cbxServerType.SelectedIndex = Constants.ServerType.Lync2010 Then
                ' Here the export box names a back-end instance, matching the back-end routing in
                ' GenerateJobConfig and HandleExportComplete.
                lblExportDBInstance.Text = Constants.LABEL_EXPORT_DB_BE_INSTANCE_HEADER
                ttpMain.SetToolTip(tbxExportDBInstance, Constants.TOOLTIP_EXPORT_DB_LYNC2010_ENT)
                tbxExportDBInstance.Show()
                lblExportDBInstance.Show()

                ToggleDeleteTabUI(True, True)
                ToggleDeleteTabUI(False, True)

                lblDeleteDataDBInstanceFE.Text = Constants.LABEL_DB_FE_INSTANCES_HEADER
                ttpMain.SetToolTip(tbxDeleteDataDBInstanceFE, Constants.TOOLTIP_DB_FE_INSTANCES_LYNC2010_ENT)

                lblDeleteDataDBInstanceBE.Text = Constants.LABEL_DB_BE_INSTANCES_HEADER
                ttpMain.SetToolTip(tbxDeleteDataDBInstanceBE, Constants.TOOLTIP_DB_BE_INSTANCES_LYNC2010)

                ' Update the Validate User Disabled button configuration.
                btnDeleteDataValidateUsersDisabled.Show()
                pbrValidateDisable.Show()
                lblDeleteDataValidateDisableResult.Show()
                btnDeleteData.Enabled = False

            Else
                ' Reached for Lync 2013 and S4B 2015, and also when no server type is selected (-1).
                lblExportDBInstance.Text = Constants.LABEL_EXPORT_DB_FE_INSTANCE_HEADER
                ttpMain.SetToolTip(tbxExportDBInstance, Constants.TOOLTIP_EXPORT_DB_LYNC2013)
                tbxExportDBInstance.Show()
                lblExportDBInstance.Show()

                ToggleDeleteTabUI(True, True)
                ToggleDeleteTabUI(False, False)

                lblDeleteDataDBInstanceFE.Text = Constants.LABEL_DB_FE_INSTANCES_HEADER
                ttpMain.SetToolTip(tbxDeleteDataDBInstanceFE, Constants.TOOLTIP_DB_FE_INSTANCES_LYNC2013)


                ' Update the Validate User Disabled button configuration.
                btnDeleteDataValidateUsersDisabled.Show()
                pbrValidateDisable.Show()
                lblDeleteDataValidateDisableResult.Show()
                btnDeleteData.Enabled = False


            End If
        End If

        ' Clear the Delete User Data List Boxes.
        lbxDeleteDataDBInstancesBE.Items.Clear()
        ' Every type or edition change empties both lists, including entries added by a finished
        ' export.
        lbxDeleteDataDBInstancesFE.Items.Clear()


    End Sub

    ''' <summary>
    ''' isFrontEnd picks the control set and isShow its visibility. The two sets are independent, so
    ''' each call changes one side only.
    ''' </summary>
    Private Sub ToggleDeleteTabUI(ByVal isFrontEnd As Boolean, ByVal isShow As Boolean)
        If isFrontEnd Then
            If isShow Then
                lbxDeleteDataDBInstancesFE.Show()
                btnDeleteDataDBAddFE.Show()
                btnDeleteDataDBRemoveFE.Show()
                lblDeleteDataDBInstanceFE.Show()
                tbxDeleteDataDBInstanceFE.Show()
            Else
                lbxDeleteDataDBInstancesFE.Hide()
                btnDeleteDataDBAddFE.Hide()
                btnDeleteDataDBRemoveFE.Hide()
                lblDeleteDataDBInstanceFE.Hide()
                tbxDeleteDataDBInstanceFE.Hide()
            End If

        Else
            If isShow Then
                lbxDeleteDataDBInstancesBE.Show()
                btnDeleteDataDBAddBE.Show()
                btnDeleteDataDBRemoveBE.Show()
                lblDeleteDataDBInstanceBE.Show()
                tbxDeleteDataDBInstanceBE.Show()
            Else
                lbxDeleteDataDBInstancesBE.Hide()
                btnDeleteDataDBAddBE.Hide()
                btnDeleteDataDBRemoveBE.Hide()
                lblDeleteDataDBInstanceBE.Hide()
                tbxDeleteDataDBInstanceBE.Hide()
            End If
        End If

    End Sub

    Private Function isValidDeleteTabData()
        ' A visible list must hold at least one instance; a hidden list may be empty.
        If (lbxDeleteDataDBInstancesBE.Visible = True And lbxDeleteDataDBInstancesBE.Items.Count = 0) Or (lbxDeleteDataDBInstancesFE.Visible = True And lbxDeleteDataDBInstancesFE.Items.Count = 0) Then
            isValidDeleteTabData = False
        Else
            isValidDeleteTabData = True
        End If
    End Function

    Private Sub lnkFileGenerator_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkFileGenerator.LinkClicked
        ' Show the file generator.
        frmUserSelectionGenerator.Show()
    End Sub

    ''' <summary>
    ''' Validate results have no counters and update no labels here.
    ''' </summary>
    Private Sub updateCountersOnUI(ByVal jobResults As SummaryCounters)

        If jobResults.GetResultType = Constants.JobType.Export Then
            lblExportUsersProcessOkValue.Text = jobResults.getProccessedOkCount()
            lblExportUsersNotFoundValue.Text = jobResults.getNotFoundDisabledCount()
            lblExportUsersWithErrorsValue.Text = jobResults.getErroredUsersCount()

        ElseIf jobResults.GetResultType = Constants.JobType.Disable Then

            lblDisableUsersProcessOkValue.Text = jobResults.getProccessedOkCount()
            lblDisableUsersNotFoundValue.Text = jobResults.getNotFoundDisabledCount()
            lblDisableUsersWithErrorsValue.Text = jobResults.getErroredUsersCount()

        ElseIf jobResults.GetResultType = Constants.JobType.Delete Then
            lblDeleteUsersProcessOkValue.Text = jobResults.getProccessedOkCount()
            lblDeleteUsersNotFoundValue.Text = jobResults.getNotFoundDisabledCount()
            lblDeleteUsersWithErrorsValue.Text = jobResults.getErroredUsersCount()

        End If

    End Sub

    ''' <summary>
    ''' The list box items are copied into new lists, so edits made while a job runs do not reach
    ''' it. The export instance is then added to one list unless it is already there. Example: with
    ''' Lync 2010 Enterprise, back-end list {"be1\rtc"} and export box "be2\rtc", the
    ''' back-end list becomes {"be1\rtc", "be2\rtc"}. If the box held "be1\rtc", the list would stay
    ''' at one entry.
    ''' </summary>
    Private Function GenerateJobConfig(ByVal jt As Constants.JobType)
        Logger.EnterMethod()


        ' Get the FE/BE user lists.
        Dim feDbInstanceList As New List(Of String)
        Dim beDbInstanceList As New List(Of String)

        ' Populate FE list.
        For i = 0 To lbxDeleteDataDBInstancesFE.Items.Count - 1
            feDbInstanceList.Add(lbxDeleteDataDBInstancesFE.Items(i))

        Next

        ' Populate BE List.
        For i = 0 To lbxDeleteDataDBInstancesBE.Items.Count - 1
            beDbInstanceList.Add(lbxDeleteDataDBInstancesBE.Items(i))
        Next


        ' Add the Export DB instance.
        If tbxExportDBInstance.Text <> "" Then
            ' Add the instance to the list depending on the server type.
            ' For a Lync 2010 enterprise server, the export DB instance is a back end instance.
            If cbxServerType.SelectedIndex = Constants.ServerType.Lync2010 And cbxServerEdition.SelectedIndex = Constants.ServerEdition.Enterprise Then
                ' Change the backend list
                If Not beDbInstanceList.Contains(tbxExportDBInstance.Text) Then
                    beDbInstanceList.Add(tbxExportDBInstance.Text)
                End If

            Else
                ' Change the frontend list.
                If Not feDbInstanceList.Contains(tbxExportDBInstance.Text) Then
                    feDbInstanceList.Add(tbxExportDBInstance.Text)
                End If

            End If
        End If


        ' Server type and edition are passed as combo box indexes. They match Constants.ServerType
        ' and Constants.ServerEdition only while those enums are numbered from 0 without gaps,
        ' because the boxes list Enum.GetValues in ascending order. The user count is parsed from
        ' its label, so that label must hold a number. The migration group box stays disabled
        ' until a list file is loaded, and loading is what fills it.
        Dim theJobConfig As New JobConfiguration(jt, cbxServerType.SelectedIndex, cbxServerEdition.SelectedIndex, tbxLDAPServer.Text, lblUserSelectFilePath.Text, CInt(lblUserSelectionFoundValue.Text), feDbInstanceList, beDbInstanceList)

        Logger.ExitMethod()
        Return theJobConfig
    End Function

    Private Sub pbrValidateDisable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbrValidateDisable.Click

    End Sub
End Class
