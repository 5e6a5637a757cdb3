' Removes one user's data from an S4B2015 rtc database inside a single SQL transaction.
' DeleteResourceDirectory takes the shared connection from GetConnection and runs stored
' procedures, an update and a series of ExecuteCommand calls, all keyed on the resource id. It
' commits only after the last step, on ResourceDirectory. Any exception inside the sequence rolls
' the whole transaction back and the method returns False, so no step stays applied on its own.
Imports System
Imports System.Data.SqlClient

Public Class S4b2015DbConnection : Inherits LyncDbConnection

    Public Sub New(ByVal LyncBackendDbServerName As String, ByVal dbConnection As SqlConnection)
        MyBase.New(LyncBackendDbServerName, dbConnection)
    End Sub

    ''' <summary>
    ''' Deletes the Resource Directory for the specified user.
    ''' </summary>
    ''' <param name="resId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function DeleteResourceDirectory(ByVal resId As Integer) As Boolean
        Dim oCmd As New SqlCommand
        Dim rtcCon As SqlConnection
        Dim rtcTran As SqlTransaction
        Dim opResult As Boolean

        Logger.EnterMethod()

        rtcCon = GetConnection()

        ' BeginTransaction is outside the Try, so if it fails the exception goes to the caller
        ' instead of producing False.
        rtcTran = rtcCon.BeginTransaction

        Try
            oCmd.Connection = rtcCon
            ' The same command object carries the connection and transaction through every step.
            ' Each ExecuteCommand call receives it together with a table name, the id, and the
            ' column that holds the id.
            oCmd.Transaction = rtcTran

            'Invoke rtcpDeleteHomedResourceTransaction to delete Homed Resource. Use undo to turn 
            'off the disabled flag.
            oCmd.CommandText = "exec dbo.RtcpDeleteHomedResourceTransaction  " + CStr(resId) + ", 0;"
            oCmd.ExecuteNonQuery()
            Logger.LogDebug("S4b2015DbConnection::DeleteResourceDirectory:Ran dbo.RtcpDeleteHomedResourceTransaction for resource [" + CStr(resId) + "]")
            ExecuteCommand("CachedContainerMember", oCmd, CStr(resId), "MemberId")
            ExecuteCommand("ContainerMemberUser", oCmd, CStr(resId), "MemberId")
            ExecuteCommand("PromptedSubscriber", oCmd, CStr(resId), "SubscriberId")
            ExecuteCommand("Delegate", oCmd, CStr(resId), "DelegateId")
            oCmd.CommandText = "exec dbo.RtcpDeleteConferenceParticipantByEnterpriseId  " & CStr(resId) & ";"
            oCmd.ExecuteNonQuery()
            Logger.LogDebug("S4b2015DbConnection::DeleteResourceDirectory:Ran RtcpDeleteConferenceParticipantByEnterpriseId for resource [" + CStr(resId) + "]")
            ExecuteCommand("UserPolicy", oCmd, CStr(resId), "ResourceId")
            ExecuteCommand("ResourcePhone", oCmd, CStr(resId), "ResourceId")

            ' PstnMeetingId rows organised by this user are kept but cleared of their organizer
            ' and external conference ids. LastUsedDate is set to the current UTC time and LastOp
            ' to 'O'.
            oCmd.CommandText = " update dbo.PstnMeetingId set LastUsedDate = getutcdate (), OrganizerId = null, ExternalConfId = null, ExternalConfIdCksum = null, LastOp = 'O' where OrganizerId = " + CStr(resId) + ";"
            oCmd.ExecuteNonQuery()

            ExecuteCommand("RtcItem", oCmd, CStr(resId), "ItemId")
            ExecuteCommand("PUIDDirectory", oCmd, CStr(resId), "ResourceId")
            ExecuteCommand("ResourceDirectory", oCmd, CStr(resId), "ResourceId")


            Logger.LogDebug("S4b2015DbConnection::DeleteResourceDirectory:Committing transaction for resource [" + CStr(resId) + "]")

            ' Commit is reached only when every step before it succeeded. Because resId is an
            ' Integer, CStr puts a plain number into each SQL text.
            rtcTran.Commit()
            opResult = True
            Logger.LogDebug("S4b2015DbConnection::DeleteResourceDirectory:Completed Updates for resource [" + CStr(resId) + "]")

        Catch ex As Exception
            Logger.LogError("S4b2015DbConnection::DeleteResourceDirectory:Error Deleting Lync User Data for resource [" + CStr(resId) + "]..." & ex.Message)
            Logger.LogError("S4b2015DbConnection::DeleteResourceDirectory:Rolling Back Transation")
            opResult = False
            rtcTran.Rollback()
        End Try

        Logger.ExitMethod()
        Return opResult
    End Function

End Class
