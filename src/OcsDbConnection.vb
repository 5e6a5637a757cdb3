''' <summary>
''' Deletes and inspects one OCS user's rows in the back-end database, using the connection that the
''' base class's GetConnection returns. DeleteResourceDirectory runs its statements in a fixed order
''' on one command bound to one transaction: a stored procedure, deletes from tables keyed on the
''' resource, an update that detaches PstnMeetingId rows, then the ResourceDirectory row.
''' IsDisabledFlagReplicated reads a single Enabled flag with its own reader. Query failures are
''' logged and turned into return values rather than thrown.
''' </summary>
Public Class OcsDbConnection
    Inherits CommSvrDbConnection
    Public Sub New(ocsBackendDbServerName As String)
        MyBase.New(ocsBackendDbServerName)

    End Sub
    Friend Sub New(ocsBackendDbServerName As String, dbConnection As SqlClient.SqlConnection)
        MyBase.New(ocsBackendDbServerName, dbConnection)
    End Sub

    ''' <summary>
    ''' All statements run in one transaction, so either every row for resId is removed or none is.
    ''' Failure is logged, rolled back and reported as False, not thrown.
    ''' </summary>
    Public Overrides Function DeleteResourceDirectory(ByVal resId As Integer) As Boolean
        Logger.EnterMethod()
        Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim sqlTrans As SqlClient.SqlTransaction
        Dim result As Boolean
        Dim sqlCn As SqlClient.SqlConnection = GetConnection()
        ' The transaction starts before the Try, so a failure to begin it reaches the caller as an
        ' exception instead of a False result.
        sqlTrans = sqlCn.BeginTransaction()
        Try
            cmd.Connection = sqlCn
            ' SqlClient rejects a command on a connection with a pending local transaction unless
            ' its Transaction is set, so every statement below runs inside sqlTrans.
            cmd.Transaction = sqlTrans
            ' resId is an Integer, so concatenating it gives a plain number literal; the stored
            ' procedure receives it and a fixed second argument of 0.
            cmd.CommandText = "EXECUTE RtcpDeleteHomedResourceTransaction " & resId & ", 0;"
            cmd.ExecuteNonQuery()
            Logger.LogDebug("OcsDbConnection::DeleteResourceDirectory:Deleted Homed Resource")
            ' Delegate rows are matched on DelegateId rather than ResourceId, so this removes rows
            ' in which the resource appears as the delegate.
            cmd.CommandText = "DELETE FROM Delegate WHERE DelegateId = " & resId & ";"
            cmd.ExecuteNonQuery()
            Logger.LogDebug("OcsDbConnection::DeleteResourceDirectory:Deleted Delegate")
            cmd.CommandText = "DELETE FROM UserPolicy WHERE ResourceId = " & resId & ";"
            cmd.ExecuteNonQuery()
            Logger.LogDebug("OcsDbConnection::DeleteResourceDirectory:Deleted UserPolicy")
            cmd.CommandText = "DELETE FROM ResourcePhone WHERE ResourceId = " & resId & ";"
            cmd.ExecuteNonQuery()
            Logger.LogDebug("OcsDbConnection::DeleteResourceDirectory:Deleted Resource Phone")
            ' PstnMeetingId rows are kept but detached from the organizer, and their last-used
            ' date is set to now.
            cmd.CommandText = "UPDATE PstnMeetingId SET " &
                                " LastUsedDate = getutcdate(), " &
                                " OrganizerId = null," &
                                " ExternalConfId = null, " &
                                " ExternalConfIdCksum = null " &
                                "WHERE OrganizerId = " & resId & ";"
            cmd.ExecuteNonQuery()
            Logger.LogDebug("OcsDbConnection::DeleteResourceDirectory:Updated PstnMeetingId")
            ' The ResourceDirectory row is removed last, after the other rows keyed on this
            ' resource.
            cmd.CommandText = "DELETE FROM ResourceDirectory WHERE ResourceId = " & resId & ";"
            cmd.ExecuteNonQuery()
            Logger.LogDebug("OcsDbConnection::DeleteResourceDirectory:Deleted ResourceDirectory")
            Logger.LogDebug("OcsDbConnection::DeleteResourceDirectory:Committing transaction for resource [" & resId & "]")
            ' result becomes True only after Commit returns; an exception from Commit goes to the
            ' Catch, which attempts a rollback and returns False.
            sqlTrans.Commit()
            result = True
            Logger.LogDebug("OcsDbConnection::DeleteResourceDirectory:Completed Updates for resource [" & resId & "]")
        Catch ex As Exception
            Logger.LogError("OcsDbConnection::DeleteResourceDirectory:Error Deleting OCS User Data for resource [" & resId & "]..." & ex.Message)
            Logger.LogError("OcsDbConnection::DeleteResourceDirectory:Rolling Back Transation")
            result = False
            ' An exception thrown by Rollback itself is not caught here and reaches the caller.
            sqlTrans.Rollback()
        End Try
        Logger.ExitMethod()
        Return result
    End Function
    Public Overrides Function IsDisabledFlagReplicated(resId As Integer) As Boolean
        Dim isReplicated As Boolean = True
        Dim sqlCn As SqlClient.SqlConnection = GetConnection()
        Dim sqlcmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim dbReader As SqlClient.SqlDataReader = Nothing
        Try
            sqlcmd.Connection = sqlCn
            ' Here the Enabled flag is read from HomedResource. The True defaults match the Lync
            ' version: no row or an error also returns True.
            sqlcmd.CommandText = "SELECT Enabled FROM HomedResource WHERE ResourceId = " & resId
            dbReader = sqlcmd.ExecuteReader()
            ' When no row matches, Read returns False and the True default stands. Otherwise the
            ' flag is inverted: Enabled 1 gives False, Enabled 0 gives True.
            If dbReader.Read() Then
                isReplicated = Not dbReader.GetBoolean(0)
            End If
        Catch ex As Exception
            Logger.LogError("OcsDbConnection::IsDisabledFlagReplicated:Failed to get the Enabled/Disabled status for ResourceId [" & resId & "]..." & ex.Message)
        Finally
            ' The reader is closed even on failure, since a SqlConnection without multiple active
            ' result sets allows only one open reader and later commands on it would fail.
            If Not dbReader Is Nothing Then
                dbReader.Close()
            End If
        End Try
        Logger.LogDebug("OcsDbConnection::IsDisabledFlagReplicated:Returning " & isReplicated.ToString)
        Return isReplicated
    End Function

End Class
