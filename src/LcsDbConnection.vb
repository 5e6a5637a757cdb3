Imports System.Data.SqlClient

''' <summary>
''' Removes a user's presence, subscription and contact rows from the communications server back-end
''' database.
''' </summary>
Public Class LcsDbConnection
    Inherits CommSvrDbConnection


    Public Sub New(ByVal lcsBackendDbServerName As String)
        MyBase.New(lcsBackendDbServerName)
    End Sub

    Friend Sub New(ByVal lcsBackendDbServerName As String, ByVal dbConnection As SqlConnection)
        MyBase.New(lcsBackendDbServerName, dbConnection)
    End Sub

    ''' <summary>
    ''' All deletes for resId run in one transaction. Returns True after commit and False after
    ''' rollback. Errors in the deletes are logged, not thrown; a failed batch id read is thrown.
    ''' </summary>
    Public Overrides Function DeleteResourceDirectory(ByVal resId As Integer) As Boolean
        Logger.EnterMethod()
        Dim tx As SqlTransaction
        Dim cmd As SqlCommand = New SqlCommand
        Dim returnResult As Boolean
        ' Batch ids are read before the transaction starts, because their BatchSubParent rows are
        ' deleted further down. If this read fails, its error is thrown before anything is deleted.
        Dim batchIds As ArrayList = GetBatchIdsforGivenSubscriberId(resId)
        Dim batchId As Integer


        Dim conn As SqlConnection = MyBase.GetConnection
        ' A failure in any step rolls back every delete, so a user is never left partly removed.
        tx = conn.BeginTransaction
        Try

            'Build command object
            cmd.Connection = conn
            cmd.Transaction = tx
            ' @resId is added once and reused by every CommandText that follows.
            cmd.Parameters.AddWithValue("@resId", resId)


            'Delete the user info from the subscription (static table))
            cmd.CommandText = "DELETE FROM SubscriptionStatic WHERE SubscribedId = @resId;"
            cmd.ExecuteNonQuery()
            Logger.LogDebug("LcsDbConnection::DeleteResourceDirectory:Deleted SubscriptionStatic for resource [" + resId.ToString + "]")

            'Delete the (in-use) info from the subscription (dynamic table)
            cmd.CommandText = "DELETE FROM SubscriptionDynamic WHERE SubscribedId = @resId;"
            cmd.ExecuteNonQuery()
            Logger.LogDebug("LcsDbConnection::DeleteResourceDirectory:Deleted SubscriptionDynamic for resource [" + resId.ToString + "]")

            'First delete the entries from the BatchSubChild for every BatchId for the user

            For Each batchId In batchIds

                ' Child batch rows go before the BatchSubParent delete.
                cmd.CommandText = "DELETE FROM BatchSubChild WHERE BatchId = @batchId;"
                cmd.Parameters.AddWithValue("@batchId", batchId)
                cmd.ExecuteNonQuery()
                ' Without this, the next pass would add a second @batchId parameter to the same
                ' command.
                cmd.Parameters.RemoveAt("@batchId")
                Logger.LogDebug("Deleted BatchSubChild for BatchId[ " + batchId.ToString + "]")
            Next

            'Delete the registered info from the subscription (dynamic table))
            cmd.CommandText = "DELETE FROM HomedResourceRegisterTime WHERE ResourceId = @resId;"
            cmd.ExecuteNonQuery()
            Logger.LogDebug("LcsDbConnection::DeleteResourceDirectory:Deleted HomedResourceRegisterTime for resource [" + resId.ToString + "]")

            'Delete the user's presence delegation info(HomedResourcePermission table)
            cmd.CommandText = "DELETE FROM HomedResourcePermission WHERE OwnerId = @resId;"
            cmd.ExecuteNonQuery()
            Logger.LogDebug("LcsDbConnection::DeleteResourceDirectory:Deleted HomedResourcePermission for resource [" + resId.ToString + "]")


            'Delete the user from the batch subscription master file(BatchSubParent table)
            cmd.CommandText = "DELETE FROM BatchSubParent WHERE SubscriberId = @resId;"
            cmd.ExecuteNonQuery()
            Logger.LogDebug("LcsDbConnection::DeleteResourceDirectory:Deleted BatchSubParent for SubscriberId [" + resId.ToString + "]")

            'Delete the user's device info(Endpoint table)
            cmd.CommandText = "DELETE FROM Endpoint WHERE OwnerId = @resId;"
            cmd.ExecuteNonQuery()
            Logger.LogDebug("LcsDbConnection::DeleteResourceDirectory:Deleted Endpoint for resource [" + resId.ToString + "]")


            ' Association rows go before the ContactGroup and Contact rows they link.
            cmd.CommandText = "DELETE FROM ContactGroupAssoc WHERE OwnerId = @resId;"
            cmd.ExecuteNonQuery()
            Logger.LogDebug("LcsDbConnection::DeleteResourceDirectory:Deleted ContactGroupAssoc for resource [" + resId.ToString + "]")

            'Delete user's roster/contact-group info (ContactGroup table)
            cmd.CommandText = "DELETE FROM ContactGroup WHERE OwnerId = @resId;"
            cmd.ExecuteNonQuery()
            Logger.LogDebug("LcsDbConnection::DeleteResourceDirectory:Deleted ContactGroup for resource [" + resId.ToString + "]")

            'Delete user's contact info(Contact table)
            cmd.CommandText = "DELETE FROM Contact WHERE OwnerId = @resId;"
            cmd.ExecuteNonQuery()
            Logger.LogDebug("LcsDbConnection::DeleteResourceDirectory:Deleted Contact for resource [" + resId.ToString + "]")

            'Delete the user from the HomedResource table
            cmd.CommandText = "DELETE FROM HomedResource WHERE ResourceId = @resId;"
            cmd.ExecuteNonQuery()
            Logger.LogDebug("LcsDbConnection::DeleteResourceDirectory:Deleted HomedResource for resource [" + resId.ToString + "]")

            'Delete the subscriber info from the ResourceDirectory
            cmd.CommandText = "DELETE FROM ResourceDirectory WHERE ResourceId = @resId;"
            cmd.ExecuteNonQuery()
            Logger.LogDebug("LcsDbConnection::DeleteResourceDirectory:Deleted ResourceDirectory for resource [" + resId.ToString + "]")

            'Commit the transation
            Logger.LogDebug("LcsDbConnection::DeleteResourceDirectory:Committing transaction for resource [" + resId.ToString + "]")
            tx.Commit()

            returnResult = True
            Logger.LogDebug("LcsDbConnection::DeleteResourceDirectory:Completed Updates for resource [" + resId.ToString + "]")
        Catch Excep As Exception
            Logger.LogError("LcsDbConnection::DeleteResourceDirectory:Error Deleting LCS User Data for resource [" + resId.ToString + "]..." + Excep.Message)
            Logger.LogError("LcsDbConnection::DeleteResourceDirectory:Rolling Back Transation")
            returnResult = False
            tx.Rollback()
        End Try
        Logger.ExitMethod()
        Return returnResult
    End Function

    ''' <summary>
    ''' True means no HomedResource row remains for resId. The Enabled value itself is never
    ''' examined.
    ''' </summary>
    Public Overrides Function IsDisabledFlagReplicated(ByVal resId As Integer) As Boolean

        Dim conn As SqlConnection = MyBase.GetConnection
        Dim cmd As SqlCommand = New SqlCommand
        Dim dr As SqlDataReader = Nothing
        ' A query error leaves this at True as well.
        Dim result As Boolean = True
        Try

            'Build command object
            cmd.Connection = conn
            cmd.CommandText = "SELECT Enabled FROM HomedResource WHERE ResourceId = @resId"
            cmd.Parameters.AddWithValue("@resId", resId)
            dr = cmd.ExecuteReader

            'Determine whether the record still exists (in which case return False), otherwise return True.
            If dr.Read Then
                result = False
            End If
        Catch Excep As Exception
            Logger.LogError("LcsDbConnection::IsDisabledFlagReplicated:Failed to get the Enabled/Disabled status for ResourceId [" + resId.ToString + "]..." + Excep.Message)
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If

        End Try
        Logger.LogDebug("LcsDbConnection::IsDisabledFlagReplicated:Returning " + result.ToString)
        Return result
    End Function
    ''' <summary>
    ''' Finds and returns the BatchId for the given Subscriber Id. If no BatchId found, it returns a 
    ''' new ArrayList.
    ''' </summary>
    ''' <param name="resId">SubscriberId</param>
    ''' <returns>ArrayList</returns>
    ''' <remarks></remarks>
    Private Function GetBatchIdsforGivenSubscriberId(ByVal resId As Integer) As ArrayList
        ' Never returns Nothing. An error is logged and thrown, so no partial list is returned.
        Logger.EnterMethod()
        Dim cmd As SqlCommand = New SqlCommand
        Dim AlBatchId As ArrayList = Nothing

        Try
            AlBatchId = New ArrayList

            'Obtain the connetion from the pool
            cmd.Connection = MyBase.GetConnection

            'Obtain the BatchId and put it in ArrayList.
            cmd.CommandText = "SELECT BatchId FROM BatchSubParent WHERE SubscriberId = @resId;"
            cmd.Parameters.AddWithValue("@resId", resId)
            Dim rd As SqlDataReader = cmd.ExecuteReader
            If rd.HasRows = True Then
                While rd.Read
                    ' BatchId must be an int column for GetInt32.
                    AlBatchId.Add(rd.GetInt32(0))
                End While
            End If
            rd.Close()
            Logger.LogDebug("LcsDbConnection::GetBatchIdsforGivenSubscriberId:Found BatchId's for SubscriberId [" + resId.ToString + "]")

        Catch Excep As Exception
            Logger.LogError("LcsDbConnection::GetBatchIdsforGivenSubscriberId:Error while retrieving the BatchId's for SubscriberId [" + resId.ToString + "]..." + Excep.Message)
            Throw Excep
        End Try

        Logger.ExitMethod()
        Return AlBatchId
    End Function
End Class
