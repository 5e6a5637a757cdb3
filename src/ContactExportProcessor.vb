Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.IO

''' <summary>
''' This class encapsulates the logic to export the contacts of a list of users. It assumes that the master users file
''' has already been parsed and that the list of user's contact is present in the hash table contained within the userInfo
''' object.
''' </summary>
''' <remarks></remarks>
Public Class ContactExportProcessor
    Private contactFileWriter As ContactListFileWriter

    Private ldapCon As LDAPConnection = Nothing
    Private wmiCon As WMIConnection = Nothing
    Private aDbCon As CommSvrDbConnection = Nothing
    Private connFactory As DbConnectionFactory = Nothing
    Public svrTypeTest As Constants.ServerType

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Entry point of the migator utility that takes the various parameters defining the migration.
    ''' Will call the methods based on the flavor of the communication server
    ''' </summary>
    ''' <param name="svrType">OcsLcs server Type either LCS, LCS or Standalone</param>
    ''' <param name="svrEdition">Server Edition either Standard or enterprise </param>
    ''' <param name="ldapServer"> Name of the local server hosts ldap requrests</param>
    ''' <param name="userFilePath">path of the master user list file</param>
    ''' <param name="userCount">Total users in the list file</param>
    ''' <param name="feServerDbInstances">List of Front end servers names</param>
    ''' <param name="beServerDbInstances">List of back end servers names</param>
    ''' <remarks>See argument definitions</remarks>
    Public Sub GenerateFile(ByVal svrType As Integer, ByVal svrEdition As Integer, ByVal ldapServer As String, _
                              ByVal userFilePath As String, ByVal userCount As Integer, _
                              ByVal feServerDBInstances As List(Of String), _
                              ByVal beServerDBInstances As List(Of String), _
                              ByRef bgwJobProcessor As System.ComponentModel.BackgroundWorker, _
                              ByRef e As System.ComponentModel.DoWorkEventArgs)

        ' Connections are opened and the server type verified before the user file is read and the
        ' output file is created, so a misconfigured job stops before anything is written.
        Logger.EnterMethod()

        Dim hasErrors As Boolean = False

        'local variables used for processing
        Dim userList As List(Of String) = Nothing
        Dim currentUserNumber As Integer = 0

        Dim userContacts As EnduserRoster = Nothing
        Dim counters As New SummaryCounters(Constants.JobType.Export)

        Dim sqlHostName As String = Nothing

        'setup the necessary LDAP connection
        Try

            Logger.LogDebug("ContactExportProcessor::GenerateFile:Setting up required LDAP connection.")
            ldapCon = New LDAPConnection(ldapServer)

            'setup the comms server connection
            'setup the necessary data connections
            If svrType = Constants.ServerType.S4B2015 Or svrType = Constants.ServerType.Lync2013 Or svrType = Constants.ServerType.Lync2010 Then
                'Lync 2010 Or 2013. Get a direct DB connection
                Logger.LogDebug("ContactExportProcessor::GenerateFile:Server type is Lync. Using direct DB connection.")

                connFactory = New DbConnectionFactory
                ' For Lync 2010 Enterprise the database is read from the back end list; for every
                ' other Lync type it is read from the front end list. Only the first instance is
                ' used, and an empty list throws inside this Try, which is reported as a
                ' connection failure.
                If svrType = Constants.ServerType.Lync2010 And svrEdition = Constants.ServerEdition.Enterprise Then
                    sqlHostName = beServerDBInstances(0)
                Else
                    sqlHostName = feServerDBInstances(0)
                End If
                aDbCon = connFactory.GetCommSvrDbCon(sqlHostName, svrType)
                If aDbCon Is Nothing Then
                    hasErrors = True
                End If
            Else
                'non-Lync. We'll have to use WMI
                Logger.LogDebug("ContactExportProcessor::GenerateFile:Non-Lync Server. Using WMI to retrieve contacts.")
                wmiCon = New WMIConnection

                If wmiCon Is Nothing Then
                    hasErrors = True
                End If
            End If

            If ldapCon Is Nothing Then
                hasErrors = True
            End If

            If hasErrors = True Then
                Logger.LogError("ContactExportProcessor::GenerateFile:Failed to setup the necessary data connections")
                Throw New Exception(Constants.MSGBOX_CONNECTION_ERROR)
            End If
        Catch ex As Exception
            MsgBox(Constants.MSGBOX_CONNECTION_ERROR_SEE_LOG)
            ' The exception propagates out of DoWork, so the background job ends with its Error
            ' set instead of carrying on without connections.
            Throw ex
        End Try

        'Check that the server type configured by the sysadmin matches the type of server we're connected to.
        If svrType = Constants.ServerType.S4B2015 Or svrType = Constants.ServerType.Lync2013 Or svrType = Constants.ServerType.Lync2010 Then
            ' Only Lync types are checked here, because aDbCon is created only for them.
            If Not verifyDBType(svrType, aDbCon) Then
                hasErrors = True
                Logger.LogError("ContactExportProcessor::GenerateFile:Configured and detected server mismatch.")
                MsgBox(Constants.MSGBOX_DB_MISMATCH_ERROR, MsgBoxStyle.Information)
                aDbCon.Close()
                Throw New Exception(Constants.MSGBOX_DB_MISMATCH_ERROR)
            End If
        End If

        'first lets get the user list.
        userList = Utils.ReadUsersFromFile(userFilePath)

        'Lets create the output file. 
        Try
            ' A relative name, so the file lands in the current working directory, as logged
            ' below.
            contactFileWriter = New ContactListFileWriter(Constants.CONTACT_EXPORT_FILENAME)
            Logger.LogInfo("Assuming the Users have Contacts, they will be exported to: " & Environment.CurrentDirectory & "\" & contactFileWriter.GetOutFileName())

        Catch ex As Exception
            'Could not create the file...throw message and exit
            Logger.LogError("ContactExportProcessor::GenerateFile:Failed to write the output file. Ensure it is not in use by another program.")
            MsgBox(Constants.MSGBOX_OUTPUT_FILE_LOCKED, MsgBoxStyle.Exclamation)
            Throw ex
        End Try

        'check migration data connections etc are OK
        If hasErrors = True Then
            Logger.LogError("ContactExportProcessor::GenerateFile:Encountered an error while processing the Export Job.")
            MsgBox(Constants.MSGBOX_CONTACT_EXPORT_FAILED, MsgBoxStyle.Exclamation)
            Throw New Exception(Constants.MSGBOX_CONTACT_EXPORT_FAILED)
        End If

        'lets now walk the list of users, update the progress, retrieve the contacts of each user and write the records to the file
        For Each user As String In userList
            ' Cancellation is checked once per user, before any work for that user. The loop
            ' exits, but the output file is still closed and e.Result still set below.
            If bgwJobProcessor.CancellationPending = True Then
                e.Cancel = True
                Exit For
            End If
            Logger.LogDebug("ContactExportProcessor::GenerateFile:Processing user: " & user)
            ' Blank lines are skipped without counting, yet they remain in userList.Count, so the
            ' progress bar can stop short of 100 when the file has blanks.
            If user = "" Then
                Continue For
            End If
            currentUserNumber += 1

            'check if the user account is disabled/deleted
            If ldapCon.isAccountValid(user) Then
                If IsExistsCommServerAccount(user, svrType) Then
                    Try
                        userContacts = GetRosterForCommServerUser(user, svrType)
                        'write the contacts for the user
                        contactFileWriter.writeUsersContacts(userContacts)
                        Logger.LogInfo("ContactExportProcessor::GenerateFile:Processed user OK: " & user)
                        counters.userProcessedOK()

                    Catch ex As Exception
                        Logger.LogError("ContactExportProcessor::GenerateFile:Encountered an error while processing user: " & user & ". Excep: " & ex.Message)
                        counters.userErrored()
                    End Try
                Else
                    'userid or instance id do not exist. skipping this user
                    Logger.LogError("ContactExportProcessor::GenerateFile:The resource/instanceId does not exist for the user. Skipping.")
                    counters.userErrored()
                End If
            Else
                'user is disabled or not found
                Logger.LogError("ContactExportProcessor::GenerateFile:User " & user & " is not a valid user in the AD. Skipping.")
                counters.userNotFoundDisabled()
            End If

            'lets now update the progress bar OK!
            bgwJobProcessor.ReportProgress(CInt(Math.Round(currentUserNumber / userList.Count, 2, MidpointRounding.AwayFromZero) * 100), Constants.JobType.Export)

        Next

        'All done, now close the output file and the database connection
        contactFileWriter.Close()
        If aDbCon IsNot Nothing Then aDbCon.Close()

        e.Result = counters
        Logger.ExitMethod()
    End Sub

    ''' <summary>
    ''' Routes by the same Lync type test used when the connections were made: aDbCon is used only
    ''' for Lync types, wmiCon only for the rest.
    ''' </summary>
    Private Function GetRosterForCommServerUser(ByVal usr As String, ByVal server As Constants.ServerType) As EnduserRoster
        Dim userRoster As EnduserRoster = Nothing
        If server = Constants.ServerType.Lync2010 Or server = Constants.ServerType.Lync2013 Or server = Constants.ServerType.S4B2015 Then
            Logger.LogDebug("ContactExportProcessor::GetRosterForCommServerUser:Getting contacts for Lync user: " & usr)
            userRoster = aDbCon.getRosterForUser(usr)
        Else
            Logger.LogDebug("ContactExportProcessor::GetRosterForCommServerUser:Getting contacts for non-Lync user: " & usr)
            userRoster = wmiCon.getRosterForUser(usr)
        End If
        Return userRoster
    End Function

    ''' <summary>
    ''' Checks if the given user exists in the communication server.
    ''' It is possible that the user exists in the AD but does not exist on the communication server. This
    ''' can happen when the customer has a large environment and have deployed the CS server roles/
    ''' on a subset of servers in the AD domain. Or have not migrated all their users to the CS server yet.
    ''' </summary>
    ''' <param name="usr"></param>
    ''' <param name="server"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsExistsCommServerAccount(ByVal usr As String, ByVal server As Constants.ServerType) As Boolean
        Dim instanceId As String = Nothing

        If server = Constants.ServerType.Lync2010 Or server = Constants.ServerType.Lync2013 Or server = Constants.ServerType.S4B2015 Then
            'resource identity
            instanceId = CStr(aDbCon.GetResourceIdForUser(Utils.RemoveSIPPrefix(usr)))
        Else
            'Instance Id
            instanceId = wmiCon.getUserInstanceID(usr)
        End If
        Logger.LogDebug("ContactExportProcessor::IsExistsCommServerAccount:ResourceId/InstanceId for user " & usr & " is :" & instanceId)

        If instanceId Is Nothing Or instanceId = "" Then
            'We have a problem!!! probably user does not exist on the CS server . lets log it and move on to the next user
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Checks the detected server type and the configured server type match
    ''' </summary>
    ''' <param name="svrType">Server type selected by the user.</param>
    ''' <param name="dbCon">The DB connection used to crate the communication server connection.</param>
    ''' <returns>True if the types match. false otherwise.</returns>
    ''' <remarks>Returns True or false</remarks>
    Private Function verifyDBType(ByVal svrType As Integer, ByRef dbCon As CommSvrDbConnection) As Boolean
        Dim dsvrType As Constants.ServerType

        ' The first TypeOf that matches wins, so a derived connection class must be tested before
        ' any class it inherits from. A connection of none of these types leaves dsvrType at the
        ' enum's default value.
        If TypeOf dbCon Is S4b2015DbConnection Then
            dsvrType = Constants.ServerType.S4B2015
        ElseIf TypeOf dbCon Is Lync2013DbConnection Then
            dsvrType = Constants.ServerType.Lync2013
        ElseIf TypeOf dbCon Is Lync2010DbConnection Then
            dsvrType = Constants.ServerType.Lync2010
        ElseIf TypeOf dbCon Is OcsDbConnection Then
            dsvrType = Constants.ServerType.OCS2007R2
        ElseIf TypeOf dbCon Is LcsDbConnection Then
            dsvrType = Constants.ServerType.LCS2005
        End If

        If dsvrType = svrType Then
            Logger.LogDebug("ContactExportProcessor ::verifyDBType:Configured Server type matches detected server type.")
            Return True
        End If

        Logger.LogError("ContactExportProcessor::verifyDBType:Configured Server Type is: " & CType(svrType, Constants.ServerType).ToString & " but detected Server Type: " & dsvrType.ToString)
        Return False
    End Function
End Class
