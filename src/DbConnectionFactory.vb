' Opens a connection to a back-end's rtc database and wraps it in the CommSvrDbConnection subclass
' that matches that database's tables. GetCommSvrDbCon builds the connection string and opens it
' through the shared GetConnection. It then probes for marker tables with tableExists; for the
' Lync family it also uses the configured server type to choose between candidates. The open
' SqlConnection is handed to the chosen subclass, which keeps it. Callers get Nothing both when
' the server cannot be reached and when the tables match no known layout.
Imports System
Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' This class is the factory for connecting to a comms server.
''' </summary>
''' <remarks></remarks>
Public Class DbConnectionFactory

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Opens the connection before returning it, so the caller gets a live connection or Nothing.
    ''' Only a SqlException is turned into Nothing; any other exception reaches the caller.
    ''' CommSvrDbConnection.GetConnection also calls this to reopen its own connection.
    ''' </summary>
    Friend Shared Function GetConnection(ByVal connectionString As String) As SqlConnection
        Dim con As SqlConnection = New SqlConnection

        Logger.EnterMethod()
        Try
            con.ConnectionString = connectionString
            Logger.LogDebug("DbConnectionFactory::GetConnection:Attempting to Open connection with String : " & connectionString)
            con.Open()
            Logger.LogDebug("DbConnectionFactory::GetConnection:Connection Opened Ok")
        Catch e As SqlException
            Logger.LogError("DbConnectionFactory::GetConnection:Error while connecting to SQL Server, using connection string [" + connectionString + "]. " + e.Message)
            con.Close()
            con = Nothing
        End Try

        Logger.ExitMethod()
        Return con
    End Function

    Public Function GetCommSvrDbCon(ByVal serverName As String, ByVal svrType As Integer) As CommSvrDbConnection
        Dim rtcdb As String = "rtc"
        Dim con As SqlConnection
        Dim connString As String
        Dim CommSvrDbCon As CommSvrDbConnection = Nothing

        Logger.EnterMethod()
        ' Trusted_Connection=yes makes the connection use the Windows identity of the running
        ' process, so no user name or password is passed. The database is always rtc, whatever the
        ' server type.
        connString = "Server=" + serverName + ";Database=" + rtcdb + ";Trusted_Connection=yes;"
        con = GetConnection(connString)

        If con Is Nothing Then
            Logger.ExitMethod()
            Return Nothing
        End If

        'Will first detect if database is for OCS or Lync.
        'Check to see if the Resource table exists. If this table exists, then we know that the 
        'database is on a communications server.
        If tableExists(con, "Resource") Then
            Logger.LogInfo("DbConnectionFactory::GetCommSvrDbCon:Found the Resource Table, appears to be a valid Communications Server Database")

            ' The checks run in a fixed order and the first match wins. For example, a database
            ' that has an Endpoint table becomes LCS even if it also has Container and
            ' HomedResource.
            If tableExists(con, "Endpoint") Then
                Logger.LogInfo("DbConnectionFactory::GetCommSvrDbCon:Found the Endpoint table, Creating LCS Database Connection")
                CommSvrDbCon = New LcsDbConnection(serverName, con)
            ElseIf tableExists(con, "Container") And tableExists(con, "HomedResource") Then
                Logger.LogInfo("DbConnectionFactory::GetCommSvrDbCon:Found the Container and HomedResource table, Creating OCS Database Connection")
                CommSvrDbCon = New OcsDbConnection(serverName, con)
            ElseIf tableExists(con, "CertificateStore") Then
                ' ForestDirectory alone does not pick the version. It leads to S4B2015 or Lync2013
                ' only when the configured svrType asks for that one. Every other case falls to
                ' Lync2010, for example a ForestDirectory database with svrType Lync2010, or a
                ' Lync2013 request on a database without ForestDirectory.
                If tableExists(con, "ForestDirectory") And svrType = Constants.ServerType.S4B2015 Then
                    Logger.LogInfo("DbConnectionFactory::GetCommSvrDbCon:Found the CertificateStore table, dealing with a version of Skype.")
                    Logger.LogInfo("DbConnectionFactory::GetCommSvrDbCon:Found the ForestDirectory table, Creating S4B2015 Connection")
                    CommSvrDbCon = New S4b2015DbConnection(serverName, con)
                ElseIf tableExists(con, "ForestDirectory") And svrType = Constants.ServerType.Lync2013 Then
                    Logger.LogInfo("DbConnectionFactory::GetCommSvrDbCon:Found the CertificateStore table, dealing with a version of Lync.")
                    Logger.LogInfo("DbConnectionFactory::GetCommSvrDbCon:Found the ForestDirectory table, Creating Lync2013 Connection")
                    CommSvrDbCon = New Lync2013DbConnection(serverName, con)
                Else
                    Logger.LogInfo("DbConnectionFactory::GetCommSvrDbCon:Found the CertificateStore table, dealing with a version of Lync.")
                    Logger.LogInfo("DbConnectionFactory::GetCommSvrDbCon:ForestDirectory table not found, Creating Lync2010 Connection")
                    CommSvrDbCon = New Lync2010DbConnection(serverName, con)
                End If
            Else
                Logger.LogError("DbConnectionFactory::GetCommSvrDbCon:Cannot determine if [" + serverName + "] is LCS, OCS or Lync.")
            End If
        Else
            Logger.LogError("DbConnectionFactory::GetCommSvrDbCon:" & serverName & " does not appear to be a valid backend database instance for Communications Server")
        End If
        ' The connection is handed on only with a recognised database; otherwise it is closed here.
        If CommSvrDbCon Is Nothing Then
            con.Close()
        End If

        Logger.ExitMethod()
        Return CommSvrDbCon
    End Function
    Private Function tableExists(ByVal con As SqlConnection, ByVal tableName As String) As Boolean
        Dim oCmd As New SqlCommand
        Dim tableFound As Boolean = False

        Logger.EnterMethod()
        oCmd.Connection = con
        ' sysobjects has one row per database object, so the match is on the name alone. The
        ' result depends only on whether a first row comes back; the id read below is only logged.
        oCmd.CommandText = "SELECT id FROM sysobjects WHERE name = @tableName"
        oCmd.Parameters.AddWithValue("@tableName", tableName)
        Logger.LogDebug("DbConnectionFactory::tableExists:SQL is [" + oCmd.CommandText + "]")
        Dim myReader As SqlDataReader
        myReader = oCmd.ExecuteReader()
        If myReader.Read() = True Then
            Logger.LogDebug("DbConnectionFactory::tableExists:Found id [" + CStr(myReader.GetInt32(0)) + "]")
            tableFound = True
        Else
            Logger.LogDebug("DbConnectionFactory::tableExists:No result")
        End If
        ' The reader is closed before returning so that the next tableExists call can run its own
        ' reader on the same connection.
        myReader.Close()
        Logger.ExitMethod()
        Return tableFound
    End Function
End Class
