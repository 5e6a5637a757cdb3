''' <summary>
''' Reads and deletes a communications server resource's rows in its backend SQL database, using the
''' connection that the base class's GetConnection supplies. IsDisabledFlagReplicated reads one
''' resource's Enabled column from ResourceDirectory. getRosterForUser joins the contact, group and
''' resource tables into an EnduserRoster. ExecuteCommand runs a delete on a command that the caller
''' has already bound to a connection.
''' </summary>
Public MustInherit Class LyncDbConnection
    Inherits CommSvrDbConnection

    Public Sub New(LyncBackendDbServerName As String)
        MyBase.New(LyncBackendDbServerName)

    End Sub
    ''' <summary>
    ''' Hands an already created SqlConnection to the base class along with the server name.
    ''' </summary>
    Friend Sub New(LyncBackendDbServerName As String, dbConnection As SqlClient.SqlConnection)
        MyBase.New(LyncBackendDbServerName, dbConnection)


    End Sub

    ''' <summary>
    ''' Deletes every row of tableName whose IDName column equals resId, and resId goes in unquoted,
    ''' so id 42 on ResourceId gives WHERE ResourceId = 42. The caller owns cmd and must already
    ''' have set its Connection.
    ''' </summary>
    Protected Sub ExecuteCommand(tableName As String, cmd As SqlClient.SqlCommand, resId As String, IDName As String)
        cmd.CommandText = "DELETE FROM " & tableName & " WHERE " & IDName & " = " & resId & ";"
        cmd.ExecuteNonQuery()
        Logger.LogDebug("LyncDbConnection::ExecuteCommand:Deleted " & tableName & " for resource [" & resId & "]")
    End Sub

    ''' <summary>
    ''' A resource counts as replicated disabled when its Enabled column is false. The result stays
    ''' True when no row matches, and also when the query fails and the error is only logged.
    ''' </summary>
    Public Overrides Function IsDisabledFlagReplicated(resId As Integer) As Boolean
        Dim isReplicated As Boolean = True
        Dim sqlCn As SqlClient.SqlConnection = GetConnection()
        Dim sqlcmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim dbReader As SqlClient.SqlDataReader = Nothing
        Try
            sqlcmd.Connection = sqlCn
            sqlcmd.CommandText = "SELECT Enabled FROM ResourceDirectory WHERE ResourceId = " & resId
            dbReader = sqlcmd.ExecuteReader()
            If dbReader.Read() Then
                isReplicated = Not dbReader.GetBoolean(0)
            End If
        Catch ex As Exception
            Logger.LogError("LyncDbConnection::IsDisabledFlagReplicated:Failed to get the Enabled/Disabled status for ResourceId [" & resId & "]..." & ex.Message)
        Finally
            If Not dbReader Is Nothing Then
                dbReader.Close()
            End If
        End Try
        Logger.LogDebug("LyncDbConnection::IsDisabledFlagReplicated:Returning " & isReplicated.ToString)
        Return isReplicated
    End Function
    Public Overrides Function getRosterForUser(ByVal userSipUri As String) As EnduserRoster
        Logger.EnterMethod()
        Dim sqlCn As SqlClient.SqlConnection = GetConnection()
        Dim sqlcmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim dbReader As SqlClient.SqlDataReader = Nothing
        Dim groupDisplayNameBytes As Byte()
        Dim contactUserId As String
        Dim groupDisplayName As String
        Dim enduserRoster As EnduserRoster = Nothing

        Try
            sqlcmd.Connection = sqlCn
            sqlcmd.CommandText = "SELECT r.UserAtHost,cg.DisplayName " &
                                                       "FROM ContactGroupAssoc cga " &
                                                        "JOIN Resource r on cga.BuddyId = r.ResourceId " &
                                                        "JOIN ContactGroup cg on cga.GroupNumber = cg.GroupNumber and cga.OwnerId=cg.OwnerId " &
                                                        "WHERE cga.OwnerId = (select r2.ResourceId from Resource r2 where r2.UserAtHost = '" & SqlEscape(userSipUri.Remove(0, 4)) & "') " &
                                                        "order by r.UserAtHost, cga.GroupNumber"
            dbReader = sqlcmd.ExecuteReader()
            ' With no rows the method returns Nothing rather than an empty roster, so callers must
            ' check for it.
            If dbReader.HasRows Then
                enduserRoster = New EnduserRoster(userSipUri)
                Do While dbReader.Read()
                    contactUserId = dbReader.GetSqlString(0).Value
                    ' The group's DisplayName is read as raw bytes and decoded as UTF-8.
                    groupDisplayNameBytes = dbReader.GetSqlBytes(1).Buffer
                    groupDisplayName = System.Text.Encoding.UTF8.GetString(groupDisplayNameBytes)
                    enduserRoster.addContactToRoster(contactUserId, groupDisplayName)
                Loop
            Else
                Logger.LogDebug("LyncDbConnection::getRosterForUser:No Contacts or Groups found for this user. User may be disabled.")
            End If

            Logger.LogDebug("LyncDbConnection::getRosterForUser:User Processed Successfully")
        Catch ex As Exception
            Logger.LogError("LyncDbConnection::getRosterForUser:Could not get groups/contacts for Lync User [" & userSipUri & "]..." & ex.Message)
            ' Failures are logged with the user's address and passed on to the caller, whereas
            ' IsDisabledFlagReplicated swallows them.
            Throw ex
        Finally
            If Not dbReader Is Nothing Then
                dbReader.Close()
            End If
        End Try
        Logger.ExitMethod()
        Return enduserRoster
    End Function
    ''' <summary>
    ''' Doubles each single quote so the value stays inside its quoted literal, turning O'Neil into
    ''' O''Neil.
    ''' </summary>
    Private Function SqlEscape(paramVal As String)
        Return paramVal.Replace("'", "''")
    End Function

End Class
