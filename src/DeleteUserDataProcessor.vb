' Removes the stored data of every user in a list from one or more communication server databases,
' running as a BackgroundWorker job. DeleteData checks the LDAP connection and reads the user
' file, then chooses which front-end and back-end instances to open from the edition and server
' type. setupDBConnections opens them, VerifyDBTypes checks each one against the configured type,
' and only then does DeleteDataFromServers run DeleteUserDataFromServer once per connection over
' the full user list. The counters, the running user number and the progress total are fields
' shared by these methods, so the total must be set before any delete runs.
Imports System.Collections.Generic
Imports System.ComponentModel

Public Class DeleteUserDataProcessor

    ''' <summary>
    ''' Reassigned for each instance inside setupDBConnections and read only there; the connection
    ''' lists are what the rest of the class works with.
    ''' </summary>
    Private aDbCon As CommSvrDbConnection = Nothing
    Private connFactory As DbConnectionFactory = Nothing

    'local variables used for processing
    Private currentUserNum As Integer = 0
    ''' <summary>
    ''' Number of user-per-server steps in the job, the user count times the number of connections.
    ''' It is the denominator for the progress percentage.
    ''' </summary>
    Private totalNumberOfUserDeletesToDo As Integer = 0
    ''' <summary>
    ''' Created in DeleteData. DeleteUserDataFromServer adds one outcome per non-blank user per
    ''' server, and the object becomes e.Result.
    ''' </summary>
    Private counters As SummaryCounters = Nothing
    ' Every connection that setupDBConnections opened, closed by DeleteData when the job ends.
    Private openedDbConnections As New List(Of CommSvrDbConnection)

    'setup the necessary LDAP connection
    Private ldapCon As LDAPConnection = Nothing

    Public Sub New()

    End Sub

    ''' <summary>
    ''' userCount is not read; the users come from the list in userFilePath. Exceptions from
    ''' connection setup, type checking or deleting are rethrown to the BackgroundWorker after the
    ''' Finally block closes the connections, so e.Result is set only when the job finishes or is
    ''' cancelled.
    ''' </summary>
    Public Sub DeleteData(ByVal svrType As Integer, ByVal svrEdition As Integer, ByVal ldapServer As String, _
                              ByVal userFilePath As String, ByVal userCount As Integer, _
                              ByVal feServerDBInstances As List(Of String), _
                              ByVal beServerDBInstances As List(Of String), _
                              ByRef bgwJobProcessor As System.ComponentModel.BackgroundWorker, _
                              ByRef e As System.ComponentModel.DoWorkEventArgs)

        Logger.EnterMethod()

        counters = New SummaryCounters(Constants.JobType.Delete, feServerDBInstances.Count + beServerDBInstances.Count)

        connFactory = New DbConnectionFactory

        Try

            Logger.LogDebug("DeleteUserDataProcessor::DeleteData:Setting up required LDAP connection.")
            ldapCon = New LDAPConnection(ldapServer)

            If ldapCon Is Nothing Then
                Throw New Exception(Constants.MSGBOX_CONNECTION_ERROR)
            End If
        Catch ex As Exception
            Logger.LogError("DeleteUserDataProcessor::DeleteData:Failed to setup the necessary LDAP connection")
            MsgBox(Constants.MSGBOX_CONNECTION_ERROR_SEE_LOG)
            Throw ex
        End Try

        'first lets get the user list.
        Dim userList As List(Of String) = Utils.ReadUsersFromFile(userFilePath)

        ' Each list of connections is opened and type checked before its deletes run, so a failed
        ' connection or a type mismatch stops the job before data is removed. Every connection
        ' opened here is closed when the job ends, finished or failed.
        Try
            'Next lets setup the database connections
            If svrEdition = Constants.ServerEdition.Standard Then
                Logger.LogDebug("DeleteUserDataProcessor::DeleteData:Standard Edition Server. Setting up database connections.")

                'LcsDb (for LCS standalone) and OCS/Lync FE servers
                Dim dbconnections As List(Of CommSvrDbConnection) = setupDBConnections(feServerDBInstances, svrType)

                ' Example: 3 front-end instances and 200 users give 600 steps, because every
                ' server makes a full pass over the list.
                totalNumberOfUserDeletesToDo = dbconnections.Count * userList.Count

                VerifyDBTypes(svrType, dbconnections)
                DeleteDataFromServers(dbconnections, userList, bgwJobProcessor, e)
            Else
                Logger.LogDebug("DeleteUserDataProcessor::DeleteData:Enterprise Edition Server.")

                ' For LCS2005 and OCS2007R2 Enterprise, only the back-end instances are opened and
                ' the front-end names are ignored.
                If svrType = Constants.ServerType.LCS2005 Or svrType = Constants.ServerType.OCS2007R2 Then
                    Logger.LogDebug("DeleteUserDataProcessor::DeleteData:Setting up database connections for Non-Lync server.")
                    ' these are LCS 2005 and OCS 2007 R2 servers
                    Dim beDbConnections As List(Of CommSvrDbConnection) = setupDBConnections(beServerDBInstances, svrType)
                    totalNumberOfUserDeletesToDo = beDbConnections.Count * userList.Count

                    VerifyDBTypes(svrType, beDbConnections)
                    DeleteDataFromServers(beDbConnections, userList, bgwJobProcessor, e)
                ElseIf svrType = Constants.ServerType.Lync2010 Then
                    Logger.LogDebug("DeleteUserDataProcessor::DeleteData:Setting up database connections for Lync2010.")
                    Dim beDbConnections As List(Of CommSvrDbConnection) = setupDBConnections(beServerDBInstances, svrType)
                    Dim feDbConnections As List(Of CommSvrDbConnection) = setupDBConnections(feServerDBInstances, svrType)
                    ' Both lists are opened and both are checked before any delete, and back-end
                    ' data is deleted first. With 2 back-ends, 3 front-ends and 10 users, the
                    ' total is 3*10 + 2*10 = 50 steps.
                    totalNumberOfUserDeletesToDo = feDbConnections.Count * userList.Count + beDbConnections.Count * userList.Count

                    VerifyDBTypes(svrType, feDbConnections)
                    VerifyDBTypes(svrType, beDbConnections)
                    DeleteDataFromServers(beDbConnections, userList, bgwJobProcessor, e)
                    DeleteDataFromServers(feDbConnections, userList, bgwJobProcessor, e)
                ElseIf svrType = Constants.ServerType.Lync2013 Or svrType = Constants.ServerType.S4B2015 Then
                    Logger.LogDebug("DeleteUserDataProcessor::DeleteData:Setting up database connections for Lync2013.")
                    Dim feDbConnections As List(Of CommSvrDbConnection) = setupDBConnections(feServerDBInstances, svrType)
                    totalNumberOfUserDeletesToDo = feDbConnections.Count * userList.Count

                    VerifyDBTypes(svrType, feDbConnections)
                    DeleteDataFromServers(feDbConnections, userList, bgwJobProcessor, e)
                End If

            End If
        Catch ex As Exception
            Logger.LogError("DeleteUserDataProcessor::DeleteData:Hit an error while setting up the db connections.")
            Throw ex
        Finally
            ' Runs after success, cancellation or an exception. A connection that
            ' setupDBConnections already closed is closed again without effect, because
            ' CommSvrDbConnection.Close does nothing once its connection has been cleared.
            For Each dbc As CommSvrDbConnection In openedDbConnections
                dbc.Close()
            Next
        End Try

        e.Result = counters
        Logger.ExitMethod()

    End Sub

    ''' <summary>
    ''' Throws DB_MISMATCH_ABORT at the first connection whose detected type differs from stype.
    ''' That abandons the job before DeleteDataFromServers is reached for any list. The comparison
    ''' itself is done by Utils.verifyDBType.
    ''' </summary>
    Private Sub VerifyDBTypes(ByVal stype As Constants.ServerType, ByRef dbconnections As List(Of CommSvrDbConnection))
        Logger.EnterMethod()
        For Each dbcon As CommSvrDbConnection In dbconnections
            If Utils.verifyDBType(stype, dbcon) = False Then
                Throw New Exception(Constants.DB_MISMATCH_ABORT)
            End If
        Next
        Logger.ExitMethod()
    End Sub

    Private Sub DeleteDataFromServers(ByVal dbcons As List(Of CommSvrDbConnection), ByRef users As List(Of String), ByRef bgw As System.ComponentModel.BackgroundWorker, ByRef workerEvent As System.ComponentModel.DoWorkEventArgs)
        Logger.EnterMethod()
        ' Servers are processed one after another, each over the full user list. After a
        ' cancellation, the next server's loop sees CancellationPending at its first user and
        ' exits, so no further deletes run.
        For Each dbcon As CommSvrDbConnection In dbcons
            DeleteUserDataFromServer(dbcon, users, bgw, workerEvent)
        Next
        Logger.ExitMethod()
    End Sub
    Private Sub DeleteUserDataFromServer(ByRef dbcon As CommSvrDbConnection, ByVal users As List(Of String), ByRef bgwProc As System.ComponentModel.BackgroundWorker, ByRef ev As System.ComponentModel.DoWorkEventArgs)
        Logger.EnterMethod()
        For Each uid As String In users
            If bgwProc.CancellationPending = True Then
                ev.Cancel = True
                Exit For
            End If
            Logger.LogDebug("DeleteUserDataProcessor::DeleteData:Processing user: " & uid)
            If uid = "" Then
                Continue For
            End If
            ' This field is not reset between servers, so the count keeps rising across them. With
            ' 10 users on two servers, the first user of the second server reports 11/20 = 0.55,
            ' giving 55 percent. The value is rounded to two decimals before it is multiplied by
            ' 100.
            currentUserNum += 1

            'check if the user is disabled
            If ldapCon.isAccountValid(uid) Then
                Dim uidResId As Integer = -1
                Try
                    ' The SIP prefix is removed because the Resource lookup matches on UserAtHost.
                    uidResId = dbcon.GetResourceIdForUser(Utils.RemoveSIPPrefix(uid))
                    If uidResId > -1 Then
                        Logger.LogDebug("DeleteUserDataProcessor::DeleteData:Found user [" + uid + "] with ResourceId [" + CStr(uidResId) + "], proceeding to delete data")
                        ' DeleteResourceDirectory returns False instead of throwing when its own
                        ' work fails. That case and an exception from the lookup are both counted
                        ' as errors, and the loop moves on to the next user.
                        If dbcon.DeleteResourceDirectory(uidResId) Then
                            counters.userProcessedOK()
                            Logger.LogInfo("DeleteUserDataProcessor::DeleteData:User processed OK. [" + uid + "] with ResourceId [" + CStr(uidResId) + "]")
                        Else
                            counters.userErrored()
                            Logger.LogError("DeleteUserDataProcessor::DeleteData:Encountered an error while processing user: " & uid)
                        End If
                    Else
                        counters.userErrored()
                        Logger.LogError("DeleteUserDataProcessor::DeleteData:Could not find user account in DB for [" + uid + "]")
                    End If
                Catch ex As Exception
                    Logger.LogError("DeleteUserDataProcessor::DeleteData:Error Finding Communications Server User Data for user [" + uid + "]..." + ex.Message)
                    counters.userErrored()
                End Try
            Else
                'user is disabled or not found
                Logger.LogError("DeleteUserDataProcessor::DeleteData:User " & uid & " is not a valid user in the AD. Skipping.")
                counters.userNotFoundDisabled()
            End If
            'update progress
            bgwProc.ReportProgress(CInt(Math.Round(currentUserNum / totalNumberOfUserDeletesToDo, 2, MidpointRounding.AwayFromZero) * 100), Constants.JobType.Delete)
        Next
        Logger.ExitMethod()
    End Sub

    ''' <summary>
    ''' Opens one connection per instance name, in order, and records each one in
    ''' openedDbConnections. If any instance fails, the connections already opened for this list are
    ''' closed and the exception is rethrown, so the caller never receives a partial list.
    ''' </summary>
    Private Function setupDBConnections(ByRef dbinstances As List(Of String), ByVal svrType As Integer) As List(Of CommSvrDbConnection)
        Logger.EnterMethod()

        Dim dbcons As New List(Of CommSvrDbConnection)

        Try
            For Each cmdb As String In dbinstances
                aDbCon = connFactory.GetCommSvrDbCon(cmdb, svrType)
                ' CheckConnection is True when the wrapped SqlConnection is available, reopening
                ' it through the factory if it had been cleared.
                If aDbCon.CheckConnection Then
                    Logger.LogDebug("DeleteUserDataProcessor::DeleteData:Connection check OK. Adding DB Instance: " & cmdb)
                    dbcons.Add(aDbCon)
                    openedDbConnections.Add(aDbCon)
                Else
                    Logger.LogError("DeleteUserDataProcessor::DeleteData:Failed to connect to DBInstance: " & cmdb)
                    Throw New Exception(Constants.DB_INSTANCE_CONNECT_ERROR & cmdb)
                End If
            Next
        Catch ex As Exception
            For Each dbc As CommSvrDbConnection In dbcons
                If (dbc IsNot Nothing) Then
                    dbc.Close()
                End If
            Next
            Throw ex
        End Try
        Logger.ExitMethod()
        Return dbcons
    End Function

End Class
