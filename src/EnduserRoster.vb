''' <summary>
''' Holds one user's contact list in memory as a map from group name to contact list, with the owner
''' and every contact lowercased and stripped of a leading "sip:". addContactToRoster is the way
''' contacts get in: it moves a contact out of General when the contact joins a named group, refuses
''' the "~" alias for a contact already in a named group, and drops General once it empties. The
''' count, lookup and pair methods read the map back, and contactGroupPair splits each stored
''' contact into user id and domain.
''' </summary>
Public Class EnduserRoster

    Public Const GENERAL_GROUP_NAME As String = "General"
    Public Const GENERAL_GROUP_ALIAS As String = "~"
    Private roster As Dictionary(Of String, List(Of String))
    Private rosterOwner As String
    Private rosterOwnerUserId As String
    Private rosterOwnerDomain As String
    Private Const sipPrefix As String = "sip:"

    ''' <summary>
    ''' Splits a stored contact into user id and domain around its last "@". A contact without "@"
    ''' is all user id, with no domain.
    ''' </summary>
    Public Class contactGroupPair
        Private contact As String
        Private groupName As String
        Private contactDomain As String
        Private contactUserId As String

        Public Sub New(ByVal con As String, ByVal grp As String)
            Me.contact = con
            Me.groupName = grp

            If InStr(Me.contact, "@") <> 0 Then
                Me.contactDomain = Right(Me.contact, Me.contact.Length - InStrRev(Me.contact, "@"))
                Dim suri As String = Mid(Me.contact, InStr(Me.contact, ":") + 1).Replace(Me.contactDomain, "")
                Me.contactUserId = Left(suri, suri.Length - 1)
            Else
                ' With no ":" InStr returns 0, so Mid starts at 1 and keeps the whole string.
                Me.contactUserId = Mid(Me.contact, InStr(Me.contact, ":") + 1)
            End If

        End Sub

        Public Function getContactUserid() As String
            Return Me.contactUserId
        End Function
        Public Function getContactDomain() As String
            Return Me.contactDomain
        End Function
        Public Function getGroupName() As String
            Return Me.groupName
        End Function

    End Class

    Public Sub New(ByVal enduser As String)
        Me.roster = New Dictionary(Of String, List(Of String))
        Me.rosterOwner = removeSipUriPrefix(enduser.ToLower)

        ' An owner without "@" is all user id, and its domain stays Nothing.
        If InStr(enduser, "@") <> 0 Then
            Me.rosterOwnerDomain = Right(Me.rosterOwner, Me.rosterOwner.Length - InStrRev(Me.rosterOwner, "@"))
            Dim suri As String = Mid(Me.rosterOwner, InStr(Me.rosterOwner, ":") + 1).Replace(Me.rosterOwnerDomain, "")
            Me.rosterOwnerUserId = Left(suri, suri.Length - 1)
        Else
            Me.rosterOwnerUserId = Mid(Me.rosterOwner, InStr(Me.rosterOwner, ":") + 1)
        End If

        Logger.LogDebug("EnduserRoster::New:Setup roster for user: " + enduser)
    End Sub

    Public Function getRosterOwner() As String
        Return Me.rosterOwner
    End Function

    Public Function getRosterOwnerUserId() As String
        Return Me.rosterOwnerUserId
    End Function

    Public Function getRosterOwnerDomain() As String
        Return Me.rosterOwnerDomain
    End Function

    ''' <summary>
    ''' Returns True only when the contact was newly added to a group. It returns False for a
    ''' missing contact or group, for the owner, for a duplicate in the same group, and for the "~"
    ''' alias when the contact already sits in a named group.
    ''' </summary>
    Public Function addContactToRoster(ByVal contact2Add As String, ByVal contactGroup As String) As Boolean
        Logger.EnterMethod()

        Dim result As Boolean

        If Not (contact2Add = Nothing Or contact2Add = "" Or contactGroup = Nothing Or contactGroup = "") Then
            ' Lowercasing comes before prefix removal because removeSipUriPrefix only matches a
            ' lowercase "sip:".
            Dim lowerCon = contact2Add.ToLower
            Dim cleanedCon = removeSipUriPrefix(lowerCon)
            'Don't handle the case of adding roster owner as a contact
            If Me.rosterOwner <> cleanedCon Then

                If contactGroup = EnduserRoster.GENERAL_GROUP_ALIAS Then
                    'Can't add a contact reference to General group if they try to.
                    If isContactInGroupOtherThanGeneral(cleanedCon) Then
                        Return False
                    End If

                    result = addContactToGroup(cleanedCon, EnduserRoster.GENERAL_GROUP_NAME)
                Else
                    'Check if the contact was added under General and if so remove it
                    If isContactInGroup(cleanedCon, EnduserRoster.GENERAL_GROUP_NAME) Then
                        removeContactFromGroup(cleanedCon, EnduserRoster.GENERAL_GROUP_NAME)
                        'If this is the last contact getting removed from general group then free the group(since it won't be persisted either in LCS)
                        If getContactCountInGroup(EnduserRoster.GENERAL_GROUP_NAME) = 0 Then
                            Me.roster.Remove(EnduserRoster.GENERAL_GROUP_NAME)
                        End If


                    End If

                    result = addContactToGroup(cleanedCon, contactGroup)
                End If
            End If
        Else
            'If trying add Nothing contacts then
            result = False
        End If


        Logger.ExitMethod()
        Return result
    End Function

    Public Function getContactsInGroup(ByVal group As String) As List(Of String)
        ' Returns the roster's own list, so changes made by a caller alter the roster; a group
        ' that is not in the roster throws KeyNotFoundException from the dictionary.
        Return Me.roster(group)
    End Function

    Public Function getGroups() As List(Of String)
        Dim groups As List(Of String) = New List(Of String)
        For Each pair As KeyValuePair(Of String, List(Of String)) In Me.roster
            groups.Add(pair.Key)
        Next
        Return groups
    End Function

    Public Function getContactCountInRoster() As Integer
        Dim cnt As Integer = 0

        If Me.roster.Count > 0 Then
            For Each pair As KeyValuePair(Of String, List(Of String)) In Me.roster
                ' A contact in two groups is counted twice, e.g. one contact in both Work and
                ' Family gives 2.
                cnt = pair.Value.Count + cnt
            Next
        End If

        Return cnt
    End Function

    Public Function getContactCountInGroup(ByVal group As String) As Integer
        Dim cnt As Integer = 0

        If Me.roster.Count > 0 Then

            ' A missing group counts as 0 rather than throwing.
            If Me.roster.ContainsKey(group) AndAlso Me.roster(group) IsNot Nothing Then
                cnt = Me.roster(group).Count
            End If

        End If

        Return cnt

    End Function

    Public Function getAllContactGroupPairs() As List(Of contactGroupPair)
        Dim rtnCol As List(Of contactGroupPair) = New List(Of contactGroupPair)

        For Each grp As String In getGroups()
            For Each con As String In getContactsInGroup(grp)
                ' One pair is made per group membership, so a contact in two groups yields two
                ' pairs.
                Dim cgp As contactGroupPair = New contactGroupPair(con, grp)
                rtnCol.Add(cgp)
            Next
        Next
        Return rtnCol
    End Function
    Public Function isContactInGroup(ByVal contact As String, ByVal groupName As String) As Boolean
        Dim result As Boolean = False
        Dim contacts As List(Of String) = Nothing

        Me.roster.TryGetValue(groupName, contacts)
        ' Matching is exact and case-sensitive, so callers must pass the lowercased form without
        ' "sip:" that the roster stores.
        If Not contacts Is Nothing AndAlso contacts.Contains(contact) Then
            result = True
        End If

        Logger.LogDebug("EnduserRoster::isContactInGroup: Returning " + result.ToString)
        Return result
    End Function


    Public Function isContactInRoster(ByVal contact As String) As Boolean
        Dim result As Boolean = False

        If Me.roster.Count > 0 Then

            For Each pair As KeyValuePair(Of String, List(Of String)) In Me.roster
                result = isContactInGroup(contact, pair.Key)

                If result Then
                    ' Stops at the first group holding the contact.
                    Exit For
                End If
            Next

        End If

        Logger.LogDebug("EnduserRoster::isContactInRoster: Returning " + result.ToString)
        Return result
    End Function
    Private Function isContactInGroupOtherThanGeneral(ByVal contact As String) As Boolean
        Dim result As Boolean = False

        If Me.roster.Count > 0 Then

            For Each pair As KeyValuePair(Of String, List(Of String)) In Me.roster
                ' General is skipped, so a contact found only there gives False.
                If pair.Key <> EnduserRoster.GENERAL_GROUP_NAME And isContactInGroup(contact, pair.Key) Then
                    result = True
                    Exit For
                End If
            Next

        End If

        Logger.LogDebug("EnduserRoster::isContactInGroupOtherThanGeneral: Returning " + result.ToString)
        Return result
    End Function

    Private Function addContactToGroup(ByVal contact As String, ByVal group As String) As Boolean
        Dim result As Boolean = False

        'First check if the group exists in the roster
        If Me.roster.ContainsKey(group) Then
            'If the contact already exists in the roster then don't attempt to add again
            If Not Me.roster(group).Contains(contact) Then
                Me.roster(group).Add(contact)
                result = True
            End If


        Else
            'If the group/list doesn't exist then create a generic list and add the contact to it
            'and add the group to the roster
            Dim contacts As List(Of String) = New List(Of String)
            contacts.Add(contact)
            ' A group comes into being only with its first contact; General is the only group that
            ' addContactToRoster drops again when emptied.
            Me.roster.Add(group, contacts)
            result = True

        End If

        Logger.LogDebug("EnduserRoster::addContactToGroup: Returning " + result.ToString())
        Return result
    End Function

    Private Function removeContactFromGroup(ByVal contact As String, ByVal group As String) As Boolean
        Dim result As Boolean = False

        If Me.roster.ContainsKey(group) Then
            If Me.roster(group).Contains(contact) Then
                ' addContactToGroup keeps each contact once per group, so removing the first match
                ' clears it from the group.
                Me.roster(group).Remove(contact)
                result = True
            End If


        End If


        Logger.LogDebug("EnduserRoster::removeContactFromGroup: Returning " + result.ToString())
        Return result

    End Function
    Private Function removeSipUriPrefix(ByVal sipURI As String) As String
        ' The match is case-sensitive on the first four characters; a string shorter than four is
        ' returned unchanged.
        If sipPrefix = Left(sipURI, 4) Then
            Return sipURI.Remove(0, 4)
        Else
            Return sipURI
        End If
    End Function




End Class
