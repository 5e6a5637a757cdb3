' Confirms, for each user listed in a file, that a disable has replicated to every configured
' Communications Server database, then clears extra Lync attributes for that user in LDAP and
' reports progress through a BackgroundWorker. Validate opens the LDAP connection, reads the users
' and picks the front-end or back-end instance lists by edition and server type.
' setupDBConnections opens those databases, and ValidateUsersDisabledOnServers walks them server
' by server, user by user. The shared fields currentUserNum and totalNumberOfUserValidationsToDo
' turn that walk into a percentage. The first user whose disable has not replicated throws and
' ends the run.
Imports System.ComponentModel

Public Class ValidateUserDisabledProcessor
    Private aDbCon As CommSvrDbConnection = Nothing
    Private connFactory As DbConnectionFactory = Nothing
    ''' <summary>
    ''' Counts the non-empty user entries checked so far across every server of a run; Validate does
    ''' not reset it.
    ''' </summary>
    Private currentUserNum As Integer = 0
    ''' <summary>
    ''' Set by Validate to connections times user-list length before any check starts. It is zero
    ''' only when there are no connections or no users, and then no check runs, so the progress
    ''' division never uses a zero total.
    ''' </summary>
    Private totalNumberOfUserValidationsToDo As Integer = 0
    Private ldapCon As LDAPConnection = Nothing
    Private ldapServer As String = Nothing
    ''' <summary>
    ''' Handed back to the BackgroundWorker through e.Result once Validate finishes without an
    ''' exception.
    ''' </summary>
    Private counters As SummaryCounters = New SummaryCounters(Constants.JobType.Validate)
    ' Every connection that setupDBConnections opened, closed by Validate when the job ends.
    Private openedDbConnections As New List(Of CommSvrDbConnection)

    ''' <summary>
    ''' svrType and svrEdition arrive as Integers and are compared with ServerType and ServerEdition
    ''' members. A server type that matches no branch opens no database and checks nothing, yet
    ''' counters are still returned. Any exception from setup or from a check is logged and rethrown
    ''' after the Finally block closes the opened connections.
    ''' </summary>
    Public Sub Validate(ByVal svrType As Integer, _
                        ByVal svrEdition As Integer, _
                        ByVal ldapSrv As String, _
                        ByVal userFilePath As String, _
                        ByVal userCount As Integer, _
                        ByVal feServerDBInstances As List(Of String), _
                        ByVal beServerDBInstances As List(Of String), _
                        ByRef bgwJobProcessor As System.ComponentModel.BackgroundWorker, _
                        ByRef e As DoWorkEventArgs)

        Logger.EnterMethod()
        Dim users As List(Of String) = Nothing
        ldapServer = ldapSrv
        connFactory = New DbConnectionFactory()
        Dim dbCons, beDbCons As List(Of CommSvrDbConnection)

        Try
            ' An LDAP failure is shown to the user and rethrown before the user file is read or
            ' any database is opened.
            ldapCon = New LDAPConnection(ldapServer)
            If ldapCon Is Nothing Then
                Throw New Exception(Constants.MSGBOX_CONNECTION_ERROR)
            End If

        Catch ex As Exception
            Logger.LogError("ValidateUserDisabledProcessor::Validate:Failed to setup the necessary LDAP connection")
            MsgBox(Constants.MSGBOX_CONNECTION_ERROR_SEE_LOG)
            Throw ex
        End Try
        users = Utils.ReadUsersFromFile(userFilePath)

        Try
            ' Standard edition checks only the front-end instances, whatever the server type.
            If svrEdition = Constants.ServerEdition.Standard Then
                Logger.LogDebug("ValidateUserDisabledProcessor::Validate:Standard Edition Server. Setting up database connections.")
                dbCons = setupDBConnections(feServerDBInstances, svrType)
                totalNumberOfUserValidationsToDo = dbCons.Count * users.Count
                ValidateUsersDisabledOnServers(dbCons, users, bgwJobProcessor, svrEdition)
            Else     'Enterprise Edition
                Logger.LogDebug("ValidateUserDisabledProcessor::Validate:Enterprise Edition Server.")
                If (svrType = Constants.ServerType.LCS2005) Or (svrType = Constants.ServerType.OCS2007R2) Then
                    Logger.LogDebug("ValidateUserDisabledProcessor::Validate:Setting up database connections for Non-Lync server.")
                    beDbCons = setupDBConnections(beServerDBInstances, svrType)
                    totalNumberOfUserValidationsToDo = beDbCons.Count * users.Count
                    ValidateUsersDisabledOnServers(beDbCons, users, bgwJobProcessor, svrEdition)
                ElseIf svrType = Constants.ServerType.Lync2010 Then
                    Logger.LogDebug("ValidateUserDisabledProcessor::Validate:Setting up database connections for Lync2010.")
                    beDbCons = setupDBConnections(beServerDBInstances, svrType)
                    dbCons = setupDBConnections(feServerDBInstances, svrType)
                    ' Lync2010 Enterprise checks both tiers, back-end first, so the total counts
                    ' both. With 2 back-end and 3 front-end instances and 10 users, the total is
                    ' 30 + 20 = 50, and each checked user adds 2 percent.
                    totalNumberOfUserValidationsToDo = dbCons.Count * users.Count + beDbCons.Count * users.Count
                    ValidateUsersDisabledOnServers(beDbCons, users, bgwJobProcessor, svrEdition)
                    ValidateUsersDisabledOnServers(dbCons, users, bgwJobProcessor, svrEdition)
                ElseIf (svrType = Constants.ServerType.Lync2013) Or (svrType = Constants.ServerType.S4B2015) Then
                    Logger.LogDebug("ValidateUserDisabledProcessor::Validate:Setting up database connections for Lync2013.")
                    dbCons = setupDBConnections(feServerDBInstances, svrType)
                    totalNumberOfUserValidationsToDo = dbCons.Count * users.Count
                    ValidateUsersDisabledOnServers(dbCons, users, bgwJobProcessor, svrEdition)
                End If
            End If
        Catch ex As Exception
            Logger.LogError("ValidateUserDisabledProcessor::Validate:Hit an error while setting up the db connections.")
            Throw ex
        Finally
            For Each dbCon As CommSvrDbConnection In openedDbConnections
                dbCon.Close()
            Next
        End Try

        e.Result = counters
        Logger.ExitMethod()
    End Sub

    ''' <summary>
    ''' Opens one connection per instance name and returns them in input order; an empty list yields
    ''' an empty list. The first instance that fails CheckConnection stops the loop, and this call's
    ''' open connections are closed before the error is rethrown. The caller therefore gets either
    ''' every connection or an exception.
    ''' </summary>
    Private Function setupDBConnections(ByRef dbinstances As List(Of String), ByVal svrType As Integer) As List(Of CommSvrDbConnection)
        Logger.EnterMethod()
        Dim dbCons As New List(Of CommSvrDbConnection)
        Try
            For Each dbi As String In dbinstances
                'attempt to connect to each dbinstance
                aDbCon = connFactory.GetCommSvrDbCon(dbi, svrType)
                If aDbCon.CheckConnection() Then
                    Logger.LogDebug("ValidateUserDisabledProcessor::setupDBConnections:Connection check OK. Adding DB Instance: " + dbi)
                    dbCons.Add(aDbCon)
                    openedDbConnections.Add(aDbCon)
                Else
                    Throw New Exception(Constants.DB_INSTANCE_CONNECT_ERROR + dbi)
                End If
            Next dbi
        Catch ex As Exception
            'Close any open connections before exiting
            For Each dbCon As CommSvrDbConnection In dbCons
                If dbCon IsNot Nothing Then
                    dbCon.Close()
                End If
            Next dbCon
            Throw ex
        End Try
        Return dbCons
    End Function


    Private Sub ValidateUsersDisabledOnServers(ByVal dbcons As List(Of CommSvrDbConnection), _
                    ByVal users As List(Of String), _
                    ByRef bgwJobProcessor As System.ComponentModel.BackgroundWorker, _
                    ByVal svrEdition As Integer)
        Logger.EnterMethod()

        For Each aDbCon As CommSvrDbConnection In dbcons
            ValidateUsersDisabledOnServer(aDbCon, users, bgwJobProcessor, svrEdition)
        Next
        Logger.ExitMethod()
    End Sub

    ''' <summary>
    ''' Checks each user on one database and, once the disable is confirmed, clears the extra Lync
    ''' attributes through LDAP. With several databases, that LDAP call repeats for the same user
    ''' once per database.
    ''' </summary>
    Private Sub ValidateUsersDisabledOnServer(ByRef dbcon As CommSvrDbConnection, _
                                            ByVal users As List(Of String), _
                                            ByRef bgwJobProcessor As System.ComponentModel.BackgroundWorker, _
                                            ByVal svrEdition As Integer)
        Logger.EnterMethod()

        For Each userSipUri As String In users
            Logger.LogDebug("ValidateUserDisabledProcessor::ValidateUsersDisabledOnServer:Processing user: " + userSipUri)
            ' Blank entries in the user list are skipped and do not advance currentUserNum.
            If userSipUri <> "" Then
                Dim resourceId As Integer = -1
                currentUserNum = currentUserNum + 1

                Try
                    ' The database lookup uses the URI without its SIP prefix, while LDAP and the
                    ' log get the full URI. A failed lookup is only logged, which leaves
                    ' resourceId at -1 for the replication check below.
                    resourceId = dbcon.GetResourceIdForUser(Utils.RemoveSIPPrefix(userSipUri))
                    If resourceId > -1 Then
                        Logger.LogDebug("ValidateUserDisabledProcessor::ValidateUsersDisabledOnServer:Found user [" + userSipUri + "] with ResourceId [" + CStr(resourceId) + "], validating that user is disabled...")
                    Else
                        Logger.LogError("ValidateUserDisabledProcessor::ValidateUsersDisabledOnServer:Could not find user [" + userSipUri + "]")
                    End If
                Catch e As Exception
                    Logger.LogError("ValidateUserDisabledProcessor::ValidateUsersDisabledOnServer:Error Finding Communications Server User Data for user [" + userSipUri + "]..." + e.Message)
                End Try

                'check that disable has been replicated to the SQL database
                If Not (dbcon.IsDisabledFlagReplicated(resourceId)) Then
                    'We raise exception only if the flag hasn't been replicated.
                    Throw New Exception(Constants.DISABLE_VALIDATION_FAILED)
                End If
                Logger.LogInfo("ValidateUserDisabledProcessor::ValidateUsersDisabledOnServer:Verified that replication has completed for user: " + userSipUri + " on server " + dbcon.GetServerName())

                Logger.LogDebug("ValidateUserDisabledProcessor::ValidateUsersDisabledOnServer:Disabling extra Lync Attributes for user" + userSipUri)
                ldapCon.DisableExtraLyncAttributes(userSipUri, svrEdition)
                ' Progress is the fraction of checks done, rounded to two places away from zero
                ' and scaled to a percent. For example, 1 of 3 gives 0.33 and so 33, and 2 of 3
                ' gives 0.67 and so 67.
                bgwJobProcessor.ReportProgress(Math.Round(currentUserNum / totalNumberOfUserValidationsToDo, 2, MidpointRounding.AwayFromZero) * 100, Constants.JobType.Validate)
            End If
        Next userSipUri
    End Sub

End Class
