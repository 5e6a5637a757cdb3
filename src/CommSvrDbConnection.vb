Imports System
Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' <para>This class is responsible for connecting to a Comms Server and perform the necessary SQL queries.
''' </para>
''' <para>When in doubt, disabled is assumed to be false and nerInterconnect is assumed to be false.
''' </para>
''' <para>We should let the comms server client handle the scenario if they are disabled or on a peer.
''' </para>
''' </summary>
''' <remarks></remarks>
Public MustInherit Class CommSvrDbConnection
    ''' <summary>
    ''' Holds one open connection per instance. Subclasses reach it only through GetConnection, and
    ''' Close drops it so the next call opens a new one.
    ''' </summary>
    Private rtcDbCon As SqlConnection = Nothing
    Private serverName As String
    Private dbName As String = "rtc"

    Public MustOverride Function DeleteResourceDirectory(ByVal resId As Integer) As Boolean
    Public MustOverride Function IsDisabledFlagReplicated(ByVal resId As Integer) As Boolean

    Public Sub New(ByVal backendDbServerName As String)
        serverName = backendDbServerName
    End Sub

    ''' <summary>
    ''' Used by the factory to hand over the connection it already opened while probing the schema,
    ''' so GetConnection does not open a second one.
    ''' </summary>
    Friend Sub New(ByVal backendDbServerName As String, ByVal dbConnection As SqlConnection)
        Me.New(backendDbServerName)
        rtcDbCon = dbConnection
    End Sub

    ''' <summary>
    ''' Returns Nothing unless a subclass overrides it.
    ''' </summary>
    Public Overridable Function getRosterForUser(ByVal userSipUri As String) As EnduserRoster
        'this routine will be overridden in a more specific area per COMM SERVER. This here is the default
        Return Nothing
    End Function

    Protected Function GetConnection() As SqlConnection
        Logger.EnterMethod()
        ' A failed open leaves this Nothing, so every later call tries again. Callers must test
        ' the result for Nothing.
        If rtcDbCon Is Nothing Then
            Dim connectionString As String = "Server=" + serverName + ";Database=" + dbName + ";Trusted_Connection=yes;"
            rtcDbCon = DbConnectionFactory.GetConnection(connectionString)
        End If
        Logger.ExitMethod()
        Return rtcDbCon
    End Function
    ''' <summary>
    ''' Function used to check if the db connection was opened ok
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckConnection() As Boolean
        Logger.EnterMethod()
        If GetConnection() Is Nothing Then
            Logger.ExitMethod()
            Return False
        Else
            Logger.ExitMethod()
            Return True
        End If
    End Function
    ''' <summary>
    ''' Function to read the ResourceId for a Cs user from the database
    ''' </summary>
    ''' <param name="userAtHost"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetResourceIdForUser(ByVal userAtHost As String) As Integer
        Dim oCmd As New SqlCommand
        ' Stays 0 when no Resource row matches the address.
        Dim resId As Integer = 0
        Logger.EnterMethod()
        oCmd.Connection = GetConnection()
        oCmd.CommandText = "SELECT ResourceId FROM Resource WHERE UserAtHost = @userAtHost;"
        oCmd.Parameters.AddWithValue("@userAtHost", userAtHost)

        Dim myReader As SqlDataReader
        myReader = oCmd.ExecuteReader()
        If myReader.Read = True Then
            resId = myReader.GetInt32(0)
        End If
        ' The reader must be closed before the shared connection can run another command.
        myReader.Close()
        Logger.ExitMethod()
        Return resId
    End Function

    Public Sub Close()
        If Not IsNothing(rtcDbCon) Then
            rtcDbCon.Close()
            rtcDbCon = Nothing
        End If
    End Sub

    Public Function GetServerName() As String
        Return serverName
    End Function

End Class
