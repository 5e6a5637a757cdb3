' Disables a list of directory accounts on a background worker. It opens one LDAP connection,
' reads user ids from a file, and for each non-empty id checks the account and disables it. Each
' outcome is tallied in a SummaryCounters for the Disable job. Progress and cancellation go
' through the passed BackgroundWorker, and the tally is handed back as the DoWork result.
Imports Migration_Utility_V3.Constants

Public Class DisableUserProcessor

    Private ldapCon As LDAPConnection = Nothing


    Public Sub DisableUsers(ByVal svrType As Integer, ByVal svrEdition As Integer, ByVal ldapServer As String, ByVal userFilePath As String, ByVal userCount As Integer, ByRef bgwJobProcessor As System.ComponentModel.BackgroundWorker, ByRef e As System.ComponentModel.DoWorkEventArgs)
        Logger.EnterMethod()

        Dim connectionFailure As Boolean = False
        Dim users As List(Of String) = Nothing
        Dim userProcessCount As Integer = 0
        Dim summaryCounters As SummaryCounters = New SummaryCounters(JobType.Disable)
        Try
            Logger.LogDebug("DisableUserProcessor::DisableUsers:Setting up required LDAP connection.")
            ' If the connection cannot be set up, the error is logged, a message box is shown and
            ' the exception is rethrown, so no user is touched.
            Me.ldapCon = New LDAPConnection(ldapServer)
            If Me.ldapCon Is Nothing Then
                connectionFailure = True
            End If

            If connectionFailure Then
                Throw New Exception(Constants.MSGBOX_CONNECTION_ERROR)
            End If
        Catch ex As Exception
            Logger.LogError("DisableUserProcessor::DisableUsers:Failed to setup the necessary LDAP connection")
            MsgBox(Constants.MSGBOX_CONNECTION_ERROR_SEE_LOG)
            Throw ex
        End Try

        users = Utils.ReadUsersFromFile(userFilePath)
        For Each uid As String In users
            'Check if the background thread has got cancelled
            If bgwJobProcessor.CancellationPending = True Then
                ' On cancel the loop stops early, but e.Result is still set below with the counts
                ' gathered so far.
                e.Cancel = True
                Exit For
            End If

            Logger.LogDebug("DisableUserProcessor::DisableUsers:Processing user: " + uid)
            If uid <> "" Then
                userProcessCount = userProcessCount + 1

                ' isAccountValid sits outside the per-user Try, so only a failure inside
                ' DisableAccount is counted as an error and lets the loop go on; an exception from
                ' isAccountValid ends the whole run.
                If Me.ldapCon.isAccountValid(uid) Then
                    Try
                        Me.ldapCon.DisableAccount(uid, svrEdition, svrType)
                        Logger.LogInfo("DisableUserProcessor::DisableUsers:Processed user OK" + uid)
                        summaryCounters.userProcessedOK()
                    Catch ex As Exception
                        Logger.LogError("DisableUserProcessor::DisableUsers:Encountered an error while processing user: " + uid + ". Excep: " + ex.Message)
                        summaryCounters.userErrored()
                    End Try
                Else
                    Logger.LogError("DisableUserProcessor::DisableUsers:User " + uid + " is not a valid user in the AD. Skipping.")
                    summaryCounters.userNotFoundDisabled()
                End If

                ' Percent is done divided by total, rounded to two decimals and then scaled: 1 of
                ' 3 gives 0.333, rounds to 0.33 and reports 33. The total is every entry read,
                ' blank ones included, while only non-blank ids advance the count.
                bgwJobProcessor.ReportProgress(CInt(Math.Round(userProcessCount / users.Count, 2, MidpointRounding.AwayFromZero) * 100), JobType.Disable)
            End If

        Next

        e.Result = summaryCounters

        Logger.ExitMethod()
    End Sub


End Class
