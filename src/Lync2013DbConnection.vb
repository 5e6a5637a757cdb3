' Removes one resource's rows from the backend database within one SQL transaction on the
' connection the base class supplies. The sequence runs two stored procedures, an in-place update
' of the dbo.PstnMeetingId rows the resource organized, and ExecuteCommand calls naming a table
' and a column, with the item table passed as RtcItem and ResourceDirectory last. True means the
' whole sequence committed, and any failure rolls everything back and returns False.
Imports System.Data.SqlClient
Public Class Lync2013DbConnection
    Inherits LyncDbConnection

#Region "Constructor"

    Public Sub New(ByVal LyncBackendDbServerName As String, ByVal dbConnection As SqlClient.SqlConnection)
        MyBase.New(LyncBackendDbServerName, dbConnection)
    End Sub

#End Region

#Region "Implement Abstract Methods"

    Public Overrides Function DeleteResourceDirectory(ByVal resId As Integer) As Boolean
        Logger.EnterMethod()

        Dim command As SqlClient.SqlCommand = New SqlCommand()
        Dim retval As Boolean
        Dim sqlConn As SqlConnection = GetConnection()
        ' Started outside the Try, so a failure here reaches the caller as an exception rather
        ' than as a False result.
        Dim svrTranscation As SqlClient.SqlTransaction = sqlConn.BeginTransaction
        Try
            command.Connection = sqlConn
            command.Transaction = svrTranscation
            ' The integer resId is concatenated as digits; the same command, bound to the
            ' transaction, carries each later statement.
            command.CommandText = "exec dbo.RtcpDeleteHomedResourceTransaction  " & resId & ", 0;"
            command.ExecuteNonQuery()
            Logger.LogDebug("Lync2013DbConnection::DeleteResourceDirectory:Ran dbo.RtcpDeleteHomedResourceTransaction for resource [" & resId & "]")

            ' 2 - delete all the contacts memberships
            ExecuteCommand("CachedContainerMember", command, resId, "MemberId")

            ' 3 - delete all the membership of this resource as a group
            ExecuteCommand("ContainerMemberUser", command, resId, "MemberId")

            ' 4 - delete the prompted subscribers
            ExecuteCommand("PromptedSubscriber", command, resId, "SubscriberId")

            ' 5 - delete the delegates
            ExecuteCommand("Delegate", command, resId, "DelegateId")

            command.CommandText = "exec dbo.RtcpDeleteConferenceParticipantByEnterpriseId  " & resId & ";"
            command.ExecuteNonQuery()
            Logger.LogDebug("Lync2013DbConnection::DeleteResourceDirectory:Ran RtcpDeleteConferenceParticipantByEnterpriseId for resource [" & resId & "]")

            ExecuteCommand("UserPolicy", command, resId, "ResourceId")
            ExecuteCommand("ResourcePhone", command, resId, "ResourceId")

            ' Keeps the meeting ID rows but clears their organizer and external conference fields
            ' and stamps LastUsedDate with the current UTC time.
            command.CommandText = " update dbo.PstnMeetingId " & _
                                  "set LastUsedDate = getutcdate (), " & _
                                  "OrganizerId = null, " & _
                                  "ExternalConfId = null, " & _
                                  "ExternalConfIdCksum = null, " & _
                                  "LastOp = 'O' " & _
                                  "where OrganizerId = " & resId & ";"

            command.ExecuteNonQuery()

            ExecuteCommand("RtcItem", command, resId, "ItemId")

            ExecuteCommand("PUIDDirectory", command, resId, "ResourceId")

            ExecuteCommand("ResourceDirectory", command, resId, "ResourceId")

            Logger.LogDebug("Lync2013DbConnection::DeleteResourceDirectory:Committing transaction for resource [" & resId & "]")

            svrTranscation.Commit()
            retval = True
            Logger.LogDebug("Lync2013DbConnection::DeleteResourceDirectory:Completed Updates for resource [" & resId & "]")

        Catch ex As Exception

            Logger.LogError("Lync2013DbConnection::DeleteResourceDirectory:Error Deleting Lync User Data for resource [" & resId & "]..." & ex.Message)
            Logger.LogError("Lync2013DbConnection::DeleteResourceDirectory:Rolling Back Transation")
            retval = False

            ' Reverts all the work done on the transaction, including that of both stored
            ' procedures, so no partial deletion is kept.
            svrTranscation.Rollback()
        End Try

        Logger.ExitMethod()
        Return retval

    End Function

#End Region

End Class
