' Carries the settings of one migration job: the job type, server type and edition, LDAP server,
' user list path and count, and the front-end and back-end database instance lists. Values are set
' once at construction and read through getters. ToString flattens them into a single string of
' "Name: value|" fields.
Imports Migration_Utility_V3.Constants

Public Class JobConfiguration
    Private theJob As JobType
    Private theServerType As ServerType
    Private theServerEdition As ServerEdition
    Private theLDAPServer As String
    Private theUserListPath As String
    Private theUserCount As Integer
    Private theFrontEndDbsIns As List(Of String)
    Private theBackEndDbsIns As List(Of String)

    Public Sub New(ByVal job As JobType, ByVal svrType As ServerType, ByVal svrEdition As ServerEdition, ByVal ldapServer As String, ByVal ulPath As String, ByVal usrCount As Integer, ByRef feDB As List(Of String), ByRef beDB As List(Of String))
        Me.theJob = job
        Me.theServerType = svrType
        Me.theServerEdition = svrEdition
        Me.theLDAPServer = ldapServer
        Me.theUserListPath = ulPath
        Me.theUserCount = usrCount

        ' The caller's lists are kept by reference, not copied, so later changes to them show up
        ' here and in ToString.
        Me.theFrontEndDbsIns = feDB
        Me.theBackEndDbsIns = beDB

    End Sub

    Public Function getTheJob() As JobType
        Return Me.theJob
    End Function
    Public Function getTheServerType() As ServerType
        Return Me.theServerType
    End Function
    Public Function getTheServerEdition() As ServerEdition
        Return Me.theServerEdition
    End Function
    Public Function getTheLDAPServer() As String
        Return Me.theLDAPServer
    End Function
    Public Function getTheUserListPath() As String
        Return Me.theUserListPath
    End Function

    Public Function getTheUserCount() As Integer
        Return Me.theUserCount
    End Function

    Public Function getTheFrontEndDbsIns() As List(Of String)
        Return Me.theFrontEndDbsIns
    End Function

    Public Function getTheBackEndDbsIns() As List(Of String)
        Return Me.theBackEndDbsIns
    End Function

    Public Overrides Function ToString() As String
        Dim theString As String = Nothing
        Dim feString As String = Nothing
        Dim beString As String = Nothing
        ' A line break follows the ServerType field, so the result spans two lines. The LDAP
        ' server, the path and both lists must not be Nothing, because ToString and For Each are
        ' applied to them.
        theString = "JobType: " + Me.theJob.ToString + "|" _
                    + "ServerType: " + Me.theServerType.ToString + vbCrLf + "|" _
                    + "ServerEdition: " + Me.theServerEdition.ToString + "|" _
                    + "LDAP Server: " + Me.theLDAPServer.ToString + "|" _
                    + "UserList: " + Me.theUserListPath.ToString + "|" _
                    + "UserCount: " + Me.theUserCount.ToString + "|"
        For Each feDB As String In Me.theFrontEndDbsIns
            ' feString starts as Nothing, which VB concatenation treats as empty, so an empty list
            ' adds nothing. Example: instances A and B give "DBFE: A|DBFE: B|".
            feString = feString + "DBFE: " + feDB + "|"
        Next
        For Each beDb As String In Me.theBackEndDbsIns
            beString = beString + "DBBE: " + beDb + "|"
        Next
        theString = theString + feString + beString
        Return theString
    End Function

End Class
