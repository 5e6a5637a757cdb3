' Contact export for LCS 2005 and OCS 2007 R2, which reads users, contacts and groups through WMI
' (the WMI stand-in), and the WQL lookups it rests on.
Public Class WmiExportTests

    <Fact>
    Public Sub OcsExportJoinsContactsToTheirGroup()
        Dim before() As String = Directory.GetFiles(".", "ExportedContacts*.csv")
        Dim e As New DoWorkEventArgs(Nothing)
        ' Four users are given with a count of 4, and the counters must split them into two
        ' processed, one not found and one errored. No SQL instances are listed, because these
        ' server types are read through WMI.
        Call New ContactExportProcessor().GenerateFile(ServerType.OCS2007R2, ServerEdition.Enterprise, LDAP_HOST,
            UserFile("sip:alice@corp.example", "sip:carol@corp.example", "sip:gina@corp.example", "sip:nobody@corp.example"), 4,
            New List(Of String), New List(Of String), NewWorker(), e)
        Dim counters As SummaryCounters = e.Result
        Assert.Equal(2, counters.getProccessedOkCount())
        Assert.Equal(1, counters.getNotFoundDisabledCount())
        Assert.Equal(1, counters.getErroredUsersCount())
        Dim written() As String = File.ReadAllLines(Directory.GetFiles(".", "ExportedContacts*.csv").Except(before).Single())
        ' Unlike the Lync export, carol appears here under a single group.
        Assert.Equal({"alice,corp.example,bob,corp.example,,Friends", "alice,corp.example,carol,corp.example,,""Sales, EMEA""",
                      "alice,corp.example,zed,partner.example,,""Équipe """"A"""""""},
                     written.Skip(1).OrderBy(Function(s) s, StringComparer.Ordinal).ToArray())
    End Sub

    <Fact>
    Public Sub UnreadableContactRowCountsTheUserAsErrored()
        Dim dataFile As String = Environment.GetEnvironmentVariable("WMI_DATA_FILE")
        Dim copy As String = IO.Path.GetTempFileName()
        File.WriteAllText(copy, File.ReadAllText(dataFile) & "MSFT_SIPESUserContactData" & vbTab & "UserInstanceID={0DA00000-0000-0000-0000-000000000004}" &
                          vbTab & "SIPURI=sip:alice@corp.example" & vbTab & "groupID:uint32[]=1" & vbLf)
        ' The variable is pointed at the copy for this test only, and Finally restores the
        ' original path even when an assertion fails.
        Environment.SetEnvironmentVariable("WMI_DATA_FILE", copy)
        Try
            Dim e As New DoWorkEventArgs(Nothing)
            Call New ContactExportProcessor().GenerateFile(ServerType.LCS2005, ServerEdition.Standard, LDAP_HOST,
                UserFile("sip:dave@corp.example"), 1, New List(Of String), New List(Of String), NewWorker(), e)
            ' The contact row that cannot be read makes the user errored instead of processed,
            ' without throwing out of GenerateFile.
            Assert.Equal(0, CType(e.Result, SummaryCounters).getProccessedOkCount())
            Assert.Equal(1, CType(e.Result, SummaryCounters).getErroredUsersCount())
        Finally
            Environment.SetEnvironmentVariable("WMI_DATA_FILE", dataFile)
        End Try
    End Sub

    <Fact>
    Public Sub WhereClauseMatchesEscapedValuesWithoutRegardToCase()
        Dim wmi As New WMIConnection()
        ' An upper-case SIP scheme and name still match, so the WQL lookup ignores case.
        Assert.Equal("{0A1CE000-0000-0000-0000-000000000001}", wmi.getUserInstanceID("SIP:Alice@corp.example"))
        ' A URI holding an apostrophe and a backslash must be escaped inside the WHERE clause and
        ' still find its user.
        Assert.Equal("{00E10000-0000-0000-0000-000000000007}", wmi.getUserInstanceID("sip:o'neil\sales@corp.example"))
        ' A URI with no matching user gives Nothing rather than throwing.
        Assert.Null(wmi.getUserInstanceID("sip:gina@corp.example"))
    End Sub

End Class
