' Reads Communications Server users and their contact lists through WMI on the local machine.
' getAllUsersUri lists each user's primary URI once. getRosterForUser resolves a URI to an
' instance id through getUserInstanceID, fetches that user's contacts and groups, and joins them
' on group id into an EnduserRoster. Every query shares one ManagementScope that GetScope builds
' on first use and keeps for the object's lifetime. Each value placed inside a WQL string literal
' passes through wmiEscape first.
Imports System
Imports System.Management
Imports System.Collections.Generic

Public Class WMIConnection
#Region "private variables"
    Private Const cWMIUserClass As String = "MSFT_SIPESUserSetting"
    Private Const cWMIUserContactClass As String = "MSFT_SIPESUserContactData"
    Private Const cWMIUserACEClass As String = "MSFT_SIPESUserACEData"
    Private Const cWMIUserContactGroupClass As String = "MSFT_SIPESUserContactGroupData"
    ''' <summary>
    ''' Together with serverName, this forms the scope path \\localhost\root\cimv2 that GetScope
    ''' connects to.
    ''' </summary>
    Private WmiNamespace As String = "root\cimv2"
    Private scope As ManagementScope
    Private serverName As String = "localhost"
#End Region

#Region "public methods"
    ''' <summary>
    ''' Returns each user setting's PrimaryURI once, in first-seen order, since the Contains check
    ''' drops repeats. Errors are logged and not thrown, so on failure it returns whatever was
    ''' gathered before the error, possibly an empty list.
    ''' </summary>
    Public Function getAllUsersUri() As List(Of String)
        Logger.EnterMethod()
        Dim query As ObjectQuery
        Dim searcher As ManagementObjectSearcher
        Dim retObj As ManagementObjectCollection
        Dim userUris As List(Of String) = Nothing
        Dim primaryUri As String

        Try
            userUris = New List(Of String)
            query = New ObjectQuery("SELECT * FROM " + cWMIUserClass)

            searcher = New ManagementObjectSearcher(GetScope(), query)
            retObj = searcher.Get
            Logger.LogDebug("WMIConnection::getAllUsersUri:Search results returned")

            For Each wmiUser As ManagementObject In retObj
                primaryUri = wmiUser.Item("PrimaryURI").ToString
                If Not userUris.Contains(primaryUri) Then
                    Logger.LogDebug("WMIConnection::getAllUsersUri:Adding user " + primaryUri)
                    userUris.Add(primaryUri)
                End If
            Next wmiUser
        Catch e As Exception
            Logger.LogError("WMIConnection::getAllUsersUri:Failed to get the users using WMI" + e.Message)

        End Try
        Logger.ExitMethod()

        Return userUris

    End Function

    ''' <summary>
    ''' Returns the InstanceId of the user setting whose PrimaryURI equals the given URI, or Nothing
    ''' when none matches. If several match, the last one returned wins. Only ManagementException is
    ''' caught here; other errors reach the caller.
    ''' </summary>
    Public Function getUserInstanceID(ByVal userSipUri As String) As String
        Logger.EnterMethod()
        Dim query As ObjectQuery
        Dim searcher As ManagementObjectSearcher
        Dim retObj As ManagementObjectCollection
        Dim instanceId As String = Nothing

        Try
            ' wmiEscape keeps a quote or backslash in the URI from ending the WQL string literal
            ' early.
            query = New ObjectQuery("SELECT * FROM " + cWMIUserClass + " WHERE PrimaryURI = '" & wmiEscape(userSipUri) & "'")
            Logger.LogDebug("WMIConnection::getUserInstanceID:Searching for userInstanceId [" + query.QueryString + "]")
            searcher = New ManagementObjectSearcher(GetScope(), query)
            retObj = searcher.Get
            Logger.LogDebug("WMIConnection::getUserInstanceID:Search results returned")

            For Each wmiUser As ManagementObject In retObj
                Logger.LogDebug("WMIConnection::getUserInstanceID:Found user with PrimaryURI : " & wmiUser.Item("PrimaryURI") & ", InstanceId : " & wmiUser.Item("InstanceId"))
                instanceId = wmiUser.Item("InstanceId")
            Next wmiUser
            If ((instanceId = Nothing) Or (instanceId = "")) Then
                Logger.LogError("WMIConnection::getUserInstanceID:Could not get a valid instanceId for user [" + userSipUri + "]")
            End If
        Catch e As ManagementException
            Logger.LogError("WMIConnection::getUserInstanceID:Error while attempting to retrive the instanceId for user [" + userSipUri + "]:" + e.Message)
        End Try
        Logger.ExitMethod()
        Return instanceId
    End Function

    ''' <summary>
    ''' Returns Nothing when no instance id is found and an empty roster when contacts or groups are
    ''' missing. Otherwise it adds one entry per contact and group name that share a group id.
    ''' Errors are logged and rethrown.
    ''' </summary>
    Public Function getRosterForUser(ByVal userSipUri As String) As EnduserRoster

        Logger.EnterMethod()
        Dim instanceId As String = Nothing
        Dim contacts, groups As Dictionary(Of String, String)
        Dim roster As EnduserRoster = Nothing

        Try
            instanceId = getUserInstanceID(userSipUri)
            If Not (IsNothing(instanceId)) Then
                Logger.LogDebug("WMIConnection::getRosterForUser:Found a valid userInstanceId. Getting Roster for " + instanceId)
                roster = New EnduserRoster(userSipUri)
                contacts = getContacts(instanceId)
                groups = getGroups(instanceId)
                ' Both maps are needed: contacts carry only group ids and groups supply the names,
                ' so neither is usable alone.
                If (Not IsNothing(contacts)) And (Not IsNothing(groups)) Then
                    Logger.LogDebug("WMIConnection::getRosterForUser:Retrieved contacts and groups")
                    For Each grp As KeyValuePair(Of String, String) In groups
                        For Each contact As KeyValuePair(Of String, String) In contacts
                            'we have a valid roster
                            If grp.Value = contact.Value Then
                                Logger.LogDebug("WMIConnection::getRosterForUser:Adding contact to roster: " + contact.Key + "|" + grp.Key)
                                roster.addContactToRoster(contact.Key, grp.Key)
                            End If
                        Next contact
                    Next grp
                Else
                    Logger.LogDebug("WMIConnection::getRosterForUser:No Contacts or Groups found for user: " + userSipUri)
                End If
            End If
        Catch e As Exception
            Logger.LogError("WMIConnection::getRosterForUser:Could not get groups/contacts for user. [" + userSipUri + "]:" + e.Message)
            Throw e
        End Try

        Logger.ExitMethod()
        Return roster
    End Function
#End Region

#Region "private methods"

    ''' <summary>
    ''' Maps group name to group id as a string. Returns Nothing when there are no groups. Any
    ''' failure, including a duplicate or missing name rejected by Dictionary.Add, is logged and
    ''' thrown, so the user is not taken for one without groups.
    ''' </summary>
    Private Function getGroups(ByVal userInstanceId As String) As Dictionary(Of String, String)
        Logger.EnterMethod()
        'get all of the groups(tags) the user has
        Dim groupQuery As ObjectQuery
        Dim groupSearcher As ManagementObjectSearcher
        Dim retGroups As ManagementObjectCollection
        Dim group As ManagementObject
        Dim groups As Dictionary(Of String, String) = Nothing
        Dim groupId As UInteger
        Try
            groupQuery = New ObjectQuery("SELECT * FROM " + cWMIUserContactGroupClass + " WHERE UserInstanceID = '" & wmiEscape(userInstanceId) & "'")
            groupSearcher = New ManagementObjectSearcher(GetScope(), groupQuery)
            retGroups = groupSearcher.Get
            Logger.LogDebug("WMIConnection::getGroups:Search results returned")
            groups = New Dictionary(Of String, String)
            'cycle through groups and add name and groupId to groups
            For Each group In retGroups
                ' Read here as a single value, then turned into a string below so it can match the
                ' contact ids in getRosterForUser.
                groupId = group.GetPropertyValue("groupID")
                Logger.LogDebug("WMIConnection::getGroups:Adding Group [" + CStr(group.Item("name")) + "][" + Convert.ToString(groupId) + "]")
                groups.Add(group.Item("name"), Convert.ToString(groupId))
            Next group
            If groups.Count = 0 Then
                groups = Nothing
            End If
        Catch e As Exception
            Logger.LogDebug("WMIConnection::getGroups:Could not get the groups for InstanceId [" + userInstanceId + "]:" + e.Message)
            Throw e
        End Try
        Logger.ExitMethod()
        Return groups
    End Function

    ''' <summary>
    ''' Maps contact SIP URI to a single group id. An empty result returns Nothing. Any failure,
    ''' including a duplicate URI and a missing or empty groupID array, is logged and thrown, so the
    ''' user is not taken for one without contacts.
    ''' </summary>
    Private Function getContacts(ByVal userInstanceId As String) As Dictionary(Of String, String)
        Logger.EnterMethod()

        Dim contactQuery As ObjectQuery
        Dim contactSearcher As ManagementObjectSearcher
        Dim retContacts As ManagementObjectCollection
        Dim contact As ManagementObject
        Dim contacts As Dictionary(Of String, String) = Nothing
        Dim groupId As UInteger
        Dim propArry As System.Array
        Try
            contactQuery = New ObjectQuery("SELECT * FROM " + cWMIUserContactClass + " WHERE UserInstanceID = '" & wmiEscape(userInstanceId) & "'")
            Logger.LogDebug("WMIConnection::getContacts:Searching for contacts [" + contactQuery.QueryString + "]")
            contactSearcher = New ManagementObjectSearcher(GetScope(), contactQuery)
            retContacts = contactSearcher.Get()
            Logger.LogDebug("WMIConnection::getContacts:Search results returned")
            contacts = New Dictionary(Of String, String)
            For Each contact In retContacts
                ' On contacts, groupID is an array and only its last element is kept, so a contact
                ' whose array holds 2 and 7 maps to group 7 alone.
                propArry = contact.GetPropertyValue("groupID")
                groupId = propArry(propArry.GetUpperBound(0))
                Logger.LogDebug("WMIConnection::getContacts:Adding Contact [" + CStr(contact.Item("SIPURI")) + "][" + Convert.ToString(groupId) + "]")
                contacts.Add(contact.Item("SIPURI"), Convert.ToString(groupId))
            Next contact
            If contacts.Count = 0 Then
                contacts = Nothing
            End If
        Catch e As Exception
            Logger.LogDebug("WMIConnection::getContacts:Could not get the contacts for user [" + userInstanceId + "]:" + e.Message)
            Throw e
        End Try
        Logger.ExitMethod()
        Return contacts
    End Function

    ''' <summary>
    ''' Builds and connects the scope on first use and hands the same instance to every later query.
    ''' A scope that reports itself not connected is only logged and still returned.
    ''' </summary>
    Private Function GetScope() As ManagementScope
        If scope Is Nothing Then

            Dim pathstring As String = "\\" + serverName + "\" + WmiNamespace
            scope = New ManagementScope(pathstring)
            scope.Connect()
            If Not (scope.IsConnected) Then
                Logger.LogError("WMIConnection::GetScope:Failed to get the Management Scope. Could not connect with string: " + pathstring)
            End If
        End If
        Return scope
    End Function

    ''' <summary>
    ''' Backslashes are doubled before quotes are escaped; the other order would double the
    ''' backslash just added before each quote. For example, O'Brien\x becomes O\'Brien\\x.
    ''' </summary>
    Private Function wmiEscape(ByVal paramValue As String)
        Return paramValue.Replace("\", "\\").Replace("'", "\'")
    End Function
#End Region

End Class
