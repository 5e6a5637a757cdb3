' The directory jobs (User List File Generator, Disable Users) and the account rules they rest on,
' against the directory stand-in.
Public Class DirectoryJobTests

    ''' <summary>
    ''' Writes the list to a fresh temp file and checks that the count the job puts in e.Result
    ''' equals the number of lines written, so every test that calls it also checks the reported
    ''' count.
    ''' </summary>
    Private Function Generate(ByVal allUsers As Boolean, ByVal inputPath As String) As String()
        Dim outPath As String = IO.Path.GetTempFileName()
        Dim e As New DoWorkEventArgs(Nothing)
        Dim generator As New UserListFileGenerator()
        generator.generateFile(True, False, allUsers, inputPath, outPath, LDAP_HOST, NewWorker(), e)
        Dim written() As String = File.ReadAllLines(outPath)
        Assert.Equal(written.Length, CInt(e.Result))
        Return written
    End Function

    <Fact>
    Public Sub AllUsersListsEnabledSipUsers()
        ' With allUsers set and no input file, alice and gina must be listed while erin and frank
        ' must be left out.
        Dim written() As String = Generate(True, Nothing)
        Assert.Contains("sip:alice@corp.example", written)
        Assert.Contains("sip:gina@corp.example", written)
        Assert.DoesNotContain("sip:erin@corp.example", written)
        Assert.DoesNotContain("sip:frank@corp.example", written)
    End Sub

    <Fact>
    Public Sub InputFileTakesSipAndDnLinesAndSkipsOthers()
        ' Alice's SIP line is kept, erin's SIP line and the line that is neither SIP nor DN are
        ' dropped, and the Marketing OU DN supplies dave, frank and gina. Frank therefore comes in
        ' through the OU although the all-users run leaves him out.
        Dim input As String = UserFile("sip:alice@corp.example", "sip:erin@corp.example", "not a user line",
                                       "DN: OU=Marketing,OU=Departments,DC=corp,DC=example")
        Dim written() As String = Generate(False, input)
        ' Sorting first makes the check independent of the order in which the generator writes
        ' lines.
        Assert.Equal({"sip:alice@corp.example", "sip:dave@corp.example", "sip:frank@corp.example", "sip:gina@corp.example"},
                     written.OrderBy(Function(s) s).ToArray())
    End Sub

    <Fact>
    Public Sub DisableUsersClearsAttributesAndCountsMissingUsers()
        Dim e As New DoWorkEventArgs(Nothing)
        Dim users As String = UserFile("sip:bob@corp.example", "sip:erin@corp.example", "sip:nobody@corp.example")
        ' Of the three users, only bob is processed. Erin and the unknown nobody both land in the
        ' not-found-or-disabled counter (2), and erin's entry stays enabled.
        Call New DisableUserProcessor().DisableUsers(ServerType.Lync2013, ServerEdition.Standard, LDAP_HOST, users, 3, NewWorker(), e)
        Dim counters As SummaryCounters = e.Result
        Assert.Equal(1, counters.getProccessedOkCount())
        Assert.Equal(2, counters.getNotFoundDisabledCount())
        Dim bob As String = LdapEntry("bob")
        Assert.Contains("msRTCSIP-UserEnabled: FALSE", bob)
        ' For Lync 2013 Standard, disabling removes the home server, deployment locator and
        ' internet access attributes but keeps UserPolicies.
        Assert.DoesNotContain("msRTCSIP-PrimaryHomeServer", bob)
        Assert.DoesNotContain("msRTCSIP-DeploymentLocator", bob)
        Assert.DoesNotContain("msRTCSIP-InternetAccessEnabled", bob)
        Assert.Contains("msRTCSIP-UserPolicies", bob)
        Assert.Contains("msRTCSIP-UserEnabled: TRUE", LdapEntry("erin"))

        ' Lync 2010 Standard clears the policies and option flags in the same commit.
        Call New DisableUserProcessor().DisableUsers(ServerType.Lync2010, ServerEdition.Standard, LDAP_HOST, UserFile("sip:carol@corp.example"), 1, NewWorker(), New DoWorkEventArgs(Nothing))
        Dim carol As String = LdapEntry("carol")
        Assert.Contains("msRTCSIP-UserEnabled: FALSE", carol)
        Assert.DoesNotContain("msRTCSIP-UserPolicies", carol)
        Assert.DoesNotContain("msRTCSIP-OptionFlags", carol)
    End Sub

    <Fact>
    Public Sub AccountIsValidOnlyWhenEnabledInTheDirectory()
        Dim ldap As New LDAPConnection(LDAP_HOST)
        Dim alice As String = "SIP:Alice@corp.example"
        Assert.True(ldap.isAccountValid(alice))
        ' The local string changes after the call, so isAccountValid takes its argument by
        ' reference and rewrites it to the lower-case sip: form.
        Assert.Equal("sip:alice@corp.example", alice)
        Assert.False(ldap.isAccountValid("sip:erin@corp.example"))
        Assert.False(ldap.isAccountValid("sip:nobody@corp.example"))
    End Sub

    <Fact>
    Public Sub DroppedSharedEntryIsBoundAgainFromTheServer()
        Dim ldap As New LDAPConnection(LDAP_HOST)
        ' Each call after the shared entry is dropped, a lookup and then a disable, must bind
        ' again itself; the second close makes the disable start from no entry too.
        ldap.CloseGlobalDirEntry()
        Assert.True(ldap.isAccountValid("sip:alice@corp.example"))
        ldap.CloseGlobalDirEntry()
        ldap.DisableAccount("sip:dave@corp.example", ServerEdition.Standard, ServerType.Lync2013)
        Assert.Contains("msRTCSIP-UserEnabled: FALSE", LdapEntry("dave"))
    End Sub

End Class
