' Looks up and edits user objects in a directory through System.DirectoryServices, matching users
' by their msRTCSIP-PrimaryUserAddress value. One root entry built from the server name is cached
' in GlobalDirEntry and used as the search root by every search except GetUsersInDomainDN. The
' constructor creates that entry, and each search method rebuilds it if CloseGlobalDirEntry or a
' failed bind has cleared it. Each search finds a user, then binds the found path as a separate
' entry that the method reads or edits, commits and closes itself. Errors are logged;
' DisableAccount and CreateLdapDirectoryEntry rethrow them, while the other methods turn them into
' a return value.
Imports System.DirectoryServices

Public Class LDAPConnection
    Private serverName As String = Nothing
    Private serverEdition As Integer = Nothing
    ''' <summary>
    ''' Compared against an upper-cased path in checkLdapPrefix, so it has to stay upper case.
    ''' </summary>
    Private LdapPrefix As String = "LDAP://"
    ''' <summary>
    ''' Cached root entry owned by this instance; only CloseGlobalDirEntry releases it, after which
    ''' CreateLdapDirectoryEntry(Nothing) binds a new one.
    ''' </summary>
    Private GlobalDirEntry As DirectoryEntry = Nothing

    ''' <summary>
    ''' Binds the root entry at once, so an unreachable server or a bad name makes the constructor
    ''' throw; a Nothing name leaves GlobalDirEntry empty.
    ''' </summary>
    Public Sub New(ByVal LdapServerName As String)
        serverName = LdapServerName
        CreateLdapDirectoryEntry(Nothing)
    End Sub


    ''' <summary>
    ''' Chooses by argument: a non-Nothing path always gets a fresh, uncached entry that the caller
    ''' must close. Nothing returns the cached root, binding it first from serverName, or returns
    ''' Nothing when there is no server name. Any failure also drops the cached root before
    ''' rethrowing, so the next search method binds a new one even when only a per-user path failed.
    ''' </summary>
    Public Function CreateLdapDirectoryEntry(ByVal ldapPath As String) As DirectoryEntry
        Logger.EnterMethod()
        Try
            If ldapPath IsNot Nothing Then
                Return CreateDirectoryEntry(ldapPath)
            ElseIf GlobalDirEntry IsNot Nothing Then
                Return GlobalDirEntry
            ElseIf serverName IsNot Nothing Then
                GlobalDirEntry = CreateDirectoryEntry(serverName)
                Return GlobalDirEntry
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Logger.LogError("LDAPConnection::CreateLdapDirectoryEntry:Unexpected exception: " & ex.Message)
            CloseGlobalDirEntry()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' RefreshCache loads the entry's properties now, so a bad path or an unreachable server fails
    ''' here instead of at the first property access; ServerBind tells the provider that the path
    ''' names a specific server.
    ''' </summary>
    Private Function CreateDirectoryEntry(ByVal path As String) As DirectoryEntry
        Logger.EnterMethod()

        Dim directoryEntry As New DirectoryEntry()
        directoryEntry.Path = checkLdapPrefix(path)
        directoryEntry.AuthenticationType = AuthenticationTypes.ServerBind
        directoryEntry.RefreshCache()

        Logger.ExitMethod()
        Return directoryEntry
    End Function

    ''' <summary>
    ''' Does nothing when no root entry is cached, so a second call in a row has no effect;
    ''' afterwards the next search method binds a new root.
    ''' </summary>
    Public Sub CloseGlobalDirEntry()
        If GlobalDirEntry IsNot Nothing Then

            GlobalDirEntry.Close()
            GlobalDirEntry.Dispose()
            GlobalDirEntry = Nothing
        End If
    End Sub


    Private Function checkLdapPrefix(ByVal ldapPath As String) As String
        Logger.EnterMethod()

        If ldapPath Is Nothing Then
            Logger.ExitMethod()
            Return Nothing
        End If

        Dim retString As String
        If ldapPath.ToUpper().StartsWith(LdapPrefix) Then
            retString = ldapPath
        Else
            retString = LdapPrefix & ldapPath
        End If
        Logger.ExitMethod()
        Return retString
    End Function

    ''' <summary>
    ''' Writes each filter metacharacter as a backslash plus two hex digits, as LDAP search filters
    ''' require. The backslash is replaced first so that the backslashes added by the later
    ''' replacements are not escaped again; for example a*(b) becomes a\2a\28b\29.
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        If value Is Nothing Then
            Return Nothing
        End If
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

    ''' <summary>
    ''' Returns True when a person object whose primary SIP address equals userSipUri exists and its
    ''' account is not disabled; msRTCSIP-UserEnabled is loaded but takes no part in the filter. On
    ''' a match the ByRef argument is overwritten with the address as stored in the directory. Any
    ''' exception is logged and yields False.
    ''' </summary>
    Public Function isAccountValid(ByRef userSipUri As String) As Boolean
        Logger.EnterMethod()

        Dim AcctSearcher As DirectorySearcher = Nothing
        Dim retVal As Boolean = False
        Dim resultEntry As DirectoryEntry = Nothing

        Try
            If GlobalDirEntry Is Nothing Then
                CreateLdapDirectoryEntry(Nothing)
            End If
            AcctSearcher = New DirectorySearcher(GlobalDirEntry)
            AcctSearcher.PropertiesToLoad.Add("msRTCSIP-UserEnabled")
            ' The userAccountControl clause uses the bitwise-AND matching rule to exclude objects
            ' with bit 2 (account disabled) set; the address is escaped so that any *, ( or ) in
            ' it match literally.
            AcctSearcher.Filter = "(&(msRTCSIP-PrimaryUserAddress=" & EscapeLdapFilterValue(userSipUri) & ")(objectCategory=person)(!(userAccountControl:1.2.840.113556.1.4.803:=2)))"
            Logger.LogDebug("LDAPConnection::isAccountValid:Checking if account is valid for user [" & userSipUri & "]")

            Dim retItem As SearchResult = AcctSearcher.FindOne
            Logger.LogDebug("LDAPConnection::isAccountValid:Search results returned")

            If retItem IsNot Nothing Then
                Logger.LogDebug("LDAPConnection::isAccountValid:Account is valid and enabled.")
                retVal = True

                ' The search result carries only msRTCSIP-UserEnabled, so the found object is
                ' bound by path to read its primary address, and that entry is closed right after.
                resultEntry = CreateLdapDirectoryEntry(retItem.Path)

                userSipUri = resultEntry.Properties("msRTCSIP-PrimaryUserAddress").Value.ToString()

                resultEntry.Close()
                resultEntry.Dispose()
                resultEntry = Nothing
            Else
                Logger.LogError("LDAPConnection::isAccountValid:User does not exist or may be disabled. [" & userSipUri & "]")
                retVal = False
            End If

            AcctSearcher.Dispose()
            AcctSearcher = Nothing

        Catch ex As Exception
            Logger.LogError("LDAPConnection::isAccountValid:Error while validating account for user [" & userSipUri & "]:" & ex.Message)
            Logger.LogError(ex.ToString)
            retVal = False

            If AcctSearcher IsNot Nothing Then
                AcctSearcher.Dispose()
                AcctSearcher = Nothing
            End If

            If resultEntry IsNot Nothing Then
                resultEntry.Close()
                resultEntry.Dispose()
                resultEntry = Nothing
            End If
        End Try

        Logger.ExitMethod()
        Return retVal
    End Function

    ''' <summary>
    ''' Finds the person object by primary SIP address, whether or not its account is disabled. In
    ''' one commit it marks the object not enabled, clears its home server and, where present, its
    ''' deployment locator and internet access attributes. No match is not an error: nothing is
    ''' written and the method returns normally. Failures are logged, the searcher and entry are
    ''' released, and the exception is rethrown.
    ''' </summary>
    Public Sub DisableAccount(ByVal userSipUri As String, svrEdition As Integer, svrType As Integer)
        Logger.EnterMethod()

        Dim AcctSearcher As DirectorySearcher = Nothing
        Dim userDirEntry As DirectoryEntry = Nothing

        Try
            If GlobalDirEntry Is Nothing Then
                CreateLdapDirectoryEntry(Nothing)
            End If
            AcctSearcher = New DirectorySearcher(GlobalDirEntry)
            AcctSearcher.PropertiesToLoad.Add("msRTCSIP-PrimaryUserAddress")
            AcctSearcher.PropertiesToLoad.Add("displayName")
            AcctSearcher.PropertiesToLoad.Add("msRTCSIP-UserEnabled")

            AcctSearcher.Filter = "(&(msRTCSIP-PrimaryUserAddress=" & EscapeLdapFilterValue(userSipUri) & ")(objectCategory=person))"
            Logger.LogDebug("LDAPConnection::DisableAccount:Searching for user [" & userSipUri & "]")

            Dim userEntry As SearchResult = AcctSearcher.FindOne
            Logger.LogDebug("LDAPConnection::DisableAccount:Search results returned")

            If userEntry IsNot Nothing Then
                userDirEntry = CreateLdapDirectoryEntry(userEntry.Path)
                Logger.LogDebug("LDAPConnection::DisableAccount:Found user: " & userEntry.Path)

                'Set user to disabled
                userDirEntry.Properties("msRTCSIP-UserEnabled").Value = "FALSE"

                'Remove all the homeserver entries
                userDirEntry.Properties("msRTCSIP-PrimaryHomeServer").Value = Nothing

                ' Cleared only when present, unlike PrimaryHomeServer, which is set to Nothing
                ' unconditionally above.
                If userDirEntry.Properties.Contains("msRTCSIP-DeploymentLocator") Then
                    Logger.LogDebug("Removing AD property: msRTCSIP-DeploymentLocator")
                    ' Setting Nothing clears the whole attribute on the next commit.
                    userDirEntry.Properties("msRTCSIP-DeploymentLocator").Value = Nothing
                End If
                If userDirEntry.Properties.Contains("msRTCSIP-InternetAccessEnabled") Then
                    Logger.LogDebug("Removing AD property: msRTCSIP-InternetAccessEnabled")
                    userDirEntry.Properties("msRTCSIP-InternetAccessEnabled").Value = Nothing
                End If

                ' For Lync 2010 Standard, the two attributes that DisableExtraLyncAttributes
                ' removes are cleared here as well, in the same commit.
                If svrType = Constants.ServerType.Lync2010 And svrEdition = Constants.ServerEdition.Standard Then
                    If userDirEntry.Properties.Contains("msRTCSIP-UserPolicies") Then
                        Logger.LogDebug("LDAPConnection::DisableExtraLyncAttributes:Removing AD property: msRTCSIP-UserPolicies")
                        userDirEntry.Properties("msRTCSIP-UserPolicies").Value = Nothing
                    End If

                    If userDirEntry.Properties.Contains("msRTCSIP-OptionFlags") Then
                        Logger.LogDebug("LDAPConnection::DisableExtraLyncAttributes:Removing AD property: msRTCSIP-OptionFlags")
                        userDirEntry.Properties("msRTCSIP-OptionFlags").Value = Nothing
                    End If
                End If

                ' The property edits and the clears wait in the entry's property cache until
                ' this call writes them together.
                userDirEntry.CommitChanges()
                Logger.LogDebug("LDAPConnection::DisableAccount:Committed changes to the AD")
                userDirEntry.Close()
                userDirEntry.Dispose()
                userDirEntry = Nothing

                Logger.LogDebug("LDAPConnection::DisableAccount:User Account Disabled")
            End If
            AcctSearcher.Dispose()
            AcctSearcher = Nothing


        Catch ex As Exception
            Logger.LogError("LDAPConnection::DisableAccount:Error while attempting account disable for user [" & userSipUri & "]:" & ex.Message)
            Logger.LogError(ex.ToString)

            'dispose complex ldap objects in case of failure, and throw.
            If AcctSearcher IsNot Nothing Then
                AcctSearcher.Dispose()
                AcctSearcher = Nothing
            End If
            If userDirEntry IsNot Nothing Then
                userDirEntry.Close()
                userDirEntry.Dispose()
                userDirEntry = Nothing
            End If
            Throw ex
        End Try

        Logger.ExitMethod()
    End Sub

    ''' <summary>
    ''' Clears msRTCSIP-UserPolicies and msRTCSIP-OptionFlags, each only if present, on the person
    ''' matching the SIP address, and reports the outcome instead of throwing. It returns NotFound
    ''' when nothing matches, ProcessedOk after the commit, and FailedToProcess when any step
    ''' throws. The commit still runs and ProcessedOk is still returned when neither attribute was
    ''' present.
    ''' </summary>
    Public Function DisableExtraLyncAttributes(ByVal usersSipUri As String, ByVal svrEdition As Integer) As SummaryCounters.UserResult
        Logger.EnterMethod()

        Dim AcctSearcher As DirectorySearcher = Nothing
        Dim userDirEntry As DirectoryEntry = Nothing
        Dim disableResult As SummaryCounters.UserResult = SummaryCounters.UserResult.NotFound

        Try
            If GlobalDirEntry Is Nothing Then
                CreateLdapDirectoryEntry(Nothing)
            End If
            AcctSearcher = New DirectorySearcher(GlobalDirEntry)
            AcctSearcher.PropertiesToLoad.Add("msRTCSIP-PrimaryUserAddress")
            AcctSearcher.PropertiesToLoad.Add("displayName")
            AcctSearcher.PropertiesToLoad.Add("msRTCSIP-UserEnabled")

            AcctSearcher.Filter = "(&(msRTCSIP-PrimaryUserAddress=" & EscapeLdapFilterValue(usersSipUri) & ")(objectCategory=person))"
            Logger.LogDebug("LDAPConnection::DisableExtraLyncAttributes:Searching for user [" & usersSipUri & "]")

            Dim userEntry As SearchResult = AcctSearcher.FindOne
            Logger.LogDebug("LDAPConnection::DisableExtraLyncAttributes:Search results returned")

            If userEntry IsNot Nothing Then
                userDirEntry = CreateLdapDirectoryEntry(userEntry.Path)
                Logger.LogDebug("LDAPConnection::DisableExtraLyncAttributes:Found user: " & userEntry.Path)

                If userDirEntry.Properties.Contains("msRTCSIP-UserPolicies") Then
                    Logger.LogDebug("LDAPConnection::DisableExtraLyncAttributes:Removing AD property: msRTCSIP-UserPolicies")
                    userDirEntry.Properties("msRTCSIP-UserPolicies").Value = Nothing
                End If

                If userDirEntry.Properties.Contains("msRTCSIP-OptionFlags") Then
                    Logger.LogDebug("LDAPConnection::DisableExtraLyncAttributes:Removing AD property: msRTCSIP-OptionFlags")
                    userDirEntry.Properties("msRTCSIP-OptionFlags").Value = Nothing
                End If

                userDirEntry.CommitChanges()
                Logger.LogDebug("LDAPConnection::DisableExtraLyncAttributes:Committed changes to the AD")
                userDirEntry.Close()
                userDirEntry.Dispose()
                userDirEntry = Nothing

                disableResult = SummaryCounters.UserResult.ProcessedOk
                Logger.LogDebug("LDAPConnection::DisableExtraLyncAttributes:Extra Lync Attributes removed")
            End If

            ' Still NotFound here only when the search returned nothing, since the match branch
            ' either sets ProcessedOk or throws.
            If disableResult = SummaryCounters.UserResult.NotFound Then
                Logger.LogDebug("LDAPConnection::DisableExtraLyncAttributes:Could not find user [" & usersSipUri & "]")
            End If
            AcctSearcher.Dispose()
            AcctSearcher = Nothing


        Catch ex As Exception
            Logger.LogError("LDAPConnection::DisableExtraLyncAttributes:Error while attempting to clear the extra Lync related attributes for user [" & usersSipUri & "]:" & ex.Message)
            Logger.LogError(ex.ToString)
            disableResult = SummaryCounters.UserResult.FailedToProcess

            'dispose complex ldap objects in case of failure.
            If AcctSearcher IsNot Nothing Then
                AcctSearcher.Dispose()
                AcctSearcher = Nothing
            End If
            If userDirEntry IsNot Nothing Then
                userDirEntry.Close()
                userDirEntry.Dispose()
                userDirEntry = Nothing
            End If
        End Try

        Logger.ExitMethod()
        Return disableResult
    End Function

    ''' <summary>
    ''' Lists the primary SIP addresses of person objects with enabled accounts under the given DN,
    ''' searching from a separately bound entry rather than the cached root. The result always has
    ''' at least one element: with no matches it is a one-element array holding Nothing, and after
    ''' an error it holds whatever was collected before the failure.
    ''' </summary>
    Public Function GetUsersInDomainDN(ByVal domainDN As String) As String()
        Logger.EnterMethod()

        Dim AcctSearcher As DirectorySearcher = Nothing
        Dim returnArray() As String = Nothing
        ReDim returnArray(0)

        Try
            'now make another connection to pull the users for this DN
            Dim subEntry As DirectoryEntry = CreateLdapDirectoryEntry(serverName & "/" & domainDN)
            AcctSearcher = New DirectorySearcher(subEntry)
            AcctSearcher.PropertiesToLoad.Add("msRTCSIP-PrimaryUserAddress")
            AcctSearcher.Filter = "(&(msRTCSIP-PrimaryUserAddress=*)(objectCategory=person)(!(userAccountControl:1.2.840.113556.1.4.803:=2)))"
            Logger.LogDebug("LDAPConnection::GetUsersInDomainDN:Searching for users using LDAP search string: " & subEntry.Path)

            ' A non-zero PageSize makes the search paged, so results past the server's per-request
            ' limit are still returned; SizeLimit caps the total at 50000 entries.
            AcctSearcher.PageSize = 50000
            AcctSearcher.SizeLimit = 50000

            Dim results As System.DirectoryServices.SearchResultCollection = AcctSearcher.FindAll
            Logger.LogDebug("LDAPConnection::GetUsersInDomainDN:Search results returned")

            If results IsNot Nothing Then
                Dim userEntry As SearchResult
                For Each userEntry In results
                    ' Slot 0 starts as Nothing, which VB string comparison treats as equal to "",
                    ' so the first address fills slot 0 and each later one grows the array by one;
                    ' after three users the upper bound is 2.
                    If (returnArray(0) <> "") Then
                        'We already have a user in the array.  Need to increase the element number.
                        ReDim Preserve returnArray(UBound(returnArray) + 1)
                    End If
                    returnArray(UBound(returnArray)) = userEntry.GetDirectoryEntry().Properties("msRTCSIP-PrimaryUserAddress").Value
                    Logger.LogDebug("LDAPConnection::GetUsersInDomainDN:Found user using our DN: string.  Adding " & returnArray(UBound(returnArray)).ToString)
                Next
                results.Dispose()
            End If
            AcctSearcher.Dispose()
            AcctSearcher = Nothing
            subEntry.Close()
            subEntry.Dispose()


        Catch ex As Exception
            Logger.LogError("LDAPConnection::GetUsersInDomainDN:Error while attempting to lookup the DN in LDAP." & ex.Message)
            Logger.LogError(ex.ToString)

            If AcctSearcher IsNot Nothing Then
                AcctSearcher.Dispose()
                AcctSearcher = Nothing
            End If

        End Try
        Logger.ExitMethod()
        Return returnArray
    End Function

    ''' <summary>
    ''' Searches from the cached root and, unlike GetUsersInDomainDN, also requires
    ''' msRTCSIP-UserEnabled=TRUE. It returns an empty list when nothing matches and the addresses
    ''' gathered so far when a step fails.
    ''' </summary>
    Public Function getAllLyncUsers() As List(Of String)
        Logger.EnterMethod()

        Dim AcctSearcher As DirectorySearcher = Nothing
        Dim returnList As New List(Of String)

        Try
            If GlobalDirEntry Is Nothing Then
                CreateLdapDirectoryEntry(Nothing)
            End If
            AcctSearcher = New DirectorySearcher(GlobalDirEntry)
            AcctSearcher.PropertiesToLoad.Add("msRTCSIP-PrimaryUserAddress")

            AcctSearcher.Filter = "(&(msRTCSIP-PrimaryUserAddress=*)(objectCategory=person)(!(userAccountControl:1.2.840.113556.1.4.803:=2))(msRTCSIP-UserEnabled=TRUE))"
            Logger.LogDebug("LDAPConnection::getAllLyncUsers:Searching for users using LDAP search...")

            AcctSearcher.PageSize = 50000
            AcctSearcher.SizeLimit = 50000
            Dim results As System.DirectoryServices.SearchResultCollection = AcctSearcher.FindAll
            Logger.LogDebug("LDAPConnection::getAllLyncUsers:Search results returned")

            If results IsNot Nothing Then
                Dim userEntry As SearchResult
                For Each userEntry In results
                    returnList.Add(userEntry.GetDirectoryEntry().Properties("msRTCSIP-PrimaryUserAddress").Value)
                    Logger.LogDebug("LDAPConnection::getAllLyncUsers:Adding " & userEntry.GetDirectoryEntry().Properties("msRTCSIP-PrimaryUserAddress").Value)
                Next
                results.Dispose()
            End If
            AcctSearcher.Dispose()
            AcctSearcher = Nothing


        Catch ex As Exception
            Logger.LogError("LDAPConnection::getAllLyncUsers:Error while attempting to lookup Lync Enabled Users in LDAP." & ex.Message)
            Logger.LogError(ex.ToString)

            If AcctSearcher IsNot Nothing Then
                AcctSearcher.Dispose()
                AcctSearcher = Nothing
            End If
        End Try

        Logger.ExitMethod()
        Return returnList
    End Function


End Class
