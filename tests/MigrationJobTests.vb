' The main window's jobs on the rtc databases, through the processors as bgwMigrationJob_DoWork
' calls them, against the directory and rtc database stand-ins.
Public Class MigrationJobTests

    Private Shared ReadOnly NoInstances As New List(Of String)

    <Fact>
    Public Sub ExportWritesEachContactAndGroup()
        ' The export file name is not fixed, so the files already present are recorded here and
        ' the new one is found by difference below.
        Dim before() As String = Directory.GetFiles(".", "ExportedContacts*.csv")
        Dim e As New DoWorkEventArgs(Nothing)
        ' Two users are given with a count of 2: alice exists and has contacts, while nobody has
        ' no directory entry, so the counters should show one processed and one not found or
        ' disabled.
        Call New ContactExportProcessor().GenerateFile(ServerType.Lync2013, ServerEdition.Standard, LDAP_HOST,
            UserFile("sip:alice@corp.example", "sip:nobody@corp.example"), 2, New List(Of String) From {"localhost\lync2013"}, NoInstances, NewWorker(), e)
        ' The processor reports its outcome through e.Result as a SummaryCounters, as a
        ' BackgroundWorker's DoWork handler would.
        Dim counters As SummaryCounters = e.Result
        Assert.Equal(1, counters.getProccessedOkCount())
        Assert.Equal(1, counters.getNotFoundDisabledCount())
        ' Single throws unless exactly one new ExportedContacts file appeared, so a second export
        ' file left by this run would also fail the test.
        Dim written() As String = File.ReadAllLines(Directory.GetFiles(".", "ExportedContacts*.csv").Except(before).Single())
        Assert.Equal(CONTACT_EXPORT_FILE_HEADER, written(0))
        ' The rows are sorted ordinally so the write order does not matter. Carol appears once per
        ' group she is in. A group name holding a comma is quoted, and the quotes inside Équipe
        ' "A" are doubled within a quoted field.
        Assert.Equal({"alice,corp.example,bob,corp.example,,Friends", "alice,corp.example,carol,corp.example,,""Sales, EMEA""",
                      "alice,corp.example,carol,corp.example,,Friends", "alice,corp.example,zed,partner.example,,""Équipe """"A"""""""},
                     written.Skip(1).OrderBy(Function(s) s, StringComparer.Ordinal).ToArray())
    End Sub

    <Fact>
    Public Sub RosterOwnerWithoutAtSignIsWholeUserId()
        ' A roster owner URI with no @ gives the whole part after sip: as the user id, lowercased
        ' from Admin to admin, and no domain at all.
        Dim roster As New EnduserRoster("sip:Admin")
        Assert.Equal("admin", roster.getRosterOwnerUserId())
        Assert.Null(roster.getRosterOwnerDomain())
    End Sub

    <Fact>
    Public Sub ValidateSucceedsWhenEveryDisableHasReplicated()
        Dim e As New DoWorkEventArgs(Nothing)
        ' The two users alice and frank go to a Lync 2013 Standard instance. Validate ends
        ' normally only when none of the listed users is still enabled in the directory.
        Call New ValidateUserDisabledProcessor().Validate(ServerType.Lync2013, ServerEdition.Standard, LDAP_HOST,
            UserFile("sip:alice@corp.example", "sip:frank@corp.example"), 2, New List(Of String) From {"localhost\lync2013"}, NoInstances, NewWorker(), e)
        ' A successful run still leaves a SummaryCounters in e.Result, marked with the Validate
        ' job type.
        Assert.Equal(JobType.Validate, CType(e.Result, SummaryCounters).GetResultType())
        ' Alice's directory entry must no longer carry the Lync policy and option flag attributes
        ' once validation passes.
        Assert.DoesNotContain("msRTCSIP-UserPolicies", LdapEntry("alice"))
        Assert.DoesNotContain("msRTCSIP-OptionFlags", LdapEntry("alice"))
    End Sub

    <Fact>
    Public Sub ValidateFailsWhileOneUserIsStillEnabled()
        ' Dave is still enabled, so validation ends by throwing instead of setting counters. Here
        ' the instance goes in the second list, which the Enterprise calls fill with the back-end
        ' instance.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() Call New ValidateUserDisabledProcessor().Validate(ServerType.OCS2007R2, ServerEdition.Enterprise, LDAP_HOST,
            UserFile("sip:dave@corp.example"), 1, NoInstances, New List(Of String) From {"localhost\ocsbe"}, NewWorker(), New DoWorkEventArgs(Nothing)))
        Assert.Equal(JOB_STATUS_FAILED_TO_VALIDATE_REPLICATION, ex.Message)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheUsersRowsFromBackEndAndFrontEnd()
        Dim e As New DoWorkEventArgs(Nothing)
        ' Carol is removed from both the front-end and back-end Lync 2010 databases, while nobody
        ' is only counted as not found.
        Call New DeleteUserDataProcessor().DeleteData(ServerType.Lync2010, ServerEdition.Enterprise, LDAP_HOST,
            UserFile("sip:carol@corp.example", "sip:nobody@corp.example"), 2, New List(Of String) From {"localhost\lync2010fe"},
            New List(Of String) From {"localhost\lync2010be"}, NewWorker(), e)
        Dim counters As SummaryCounters = e.Result
        Assert.Equal(1, counters.getProccessedOkCount())
        Assert.Equal(1, counters.getNotFoundDisabledCount())
        Assert.Equal(0, counters.getErroredUsersCount())
        ' Clearing the pools in OpenSessions closes the pooled connections, so any session still
        ' established on these ports would mean a connection the processor never closed.
        Assert.Equal(0, OpenSessions(14336) + OpenSessions(14337))
        For Each db As String In {"rtc_lync2010be", "rtc_lync2010fe"}
            ' The sum of carol's rows across every table the delete touches must be zero in both
            ' databases.
            Assert.Equal("0", RtcSql(db, "SELECT (SELECT count(*) FROM ContactGroup WHERE OwnerId = 3) + (SELECT count(*) FROM ContactGroupAssoc WHERE OwnerId = 3)" &
                " + (SELECT count(*) FROM CachedContainerMember WHERE MemberId = 3) + (SELECT count(*) FROM ContainerMemberUser WHERE MemberId = 3)" &
                " + (SELECT count(*) FROM PromptedSubscriber WHERE SubscriberId = 3) + (SELECT count(*) FROM Delegate WHERE DelegateId = 3)" &
                " + (SELECT count(*) FROM ConferenceParticipant WHERE EnterpriseId = 3) + (SELECT count(*) FROM UserPolicy WHERE ResourceId = 3)" &
                " + (SELECT count(*) FROM ResourcePhone WHERE ResourceId = 3) + (SELECT count(*) FROM PstnMeetingId WHERE OrganizerId = 3)" &
                " + (SELECT count(*) FROM Item WHERE ItemId = 3) + (SELECT count(*) FROM PUIDDirectory WHERE ResourceId = 3)" &
                " + (SELECT count(*) FROM ResourceDirectory WHERE ResourceId = 3)"))
            ' Another user's ResourceDirectory row must survive, so the delete is limited to the
            ' listed user.
            Assert.Equal("1", RtcSql(db, "SELECT count(*) FROM ResourceDirectory WHERE ResourceId = 1"))
        Next
    End Sub

    <Fact>
    Public Sub LcsDeleteRemovesBatchSubscriptions()
        Dim e As New DoWorkEventArgs(Nothing)
        Call New DeleteUserDataProcessor().DeleteData(ServerType.LCS2005, ServerEdition.Enterprise, LDAP_HOST,
            UserFile("sip:frank@corp.example"), 1, NoInstances, New List(Of String) From {"localhost\lcsbe"}, NewWorker(), e)
        Assert.Equal(1, CType(e.Result, SummaryCounters).getProccessedOkCount())
        ' For LCS 2005 the delete also has to clear batch subscription parents and children and
        ' the owner's contacts. The three counts are joined with | so a single psql output can be
        ' compared.
        Assert.Equal("0|0|0", RtcSql("rtc_lcsbe", "SELECT (SELECT count(*) FROM BatchSubChild WHERE BatchId = 106) || '|' || " &
            "(SELECT count(*) FROM BatchSubParent WHERE SubscriberId = 6) || '|' || (SELECT count(*) FROM Contact WHERE OwnerId = 6)"))
    End Sub

    <Fact>
    Public Sub FailedDeleteRollsTheUserBack()
        ' Renaming PUIDDirectory makes one of the delete statements fail partway through the user.
        ' Finally puts the table back so the later tests still find it.
        RtcSql("rtc_lync2013fe", "ALTER TABLE PUIDDirectory RENAME TO PUIDDirectoryGone")
        Try
            Dim e As New DoWorkEventArgs(Nothing)
            Call New DeleteUserDataProcessor().DeleteData(ServerType.S4B2015, ServerEdition.Standard, LDAP_HOST,
                UserFile("sip:frank@corp.example"), 1, New List(Of String) From {"localhost\lync2013fe"}, NoInstances, NewWorker(), e)
            ' A failure on one user is counted as errored rather than aborting the whole job.
            Assert.Equal(1, CType(e.Result, SummaryCounters).getErroredUsersCount())
            ' The user's contact group and delegate rows are still present, so the statements that
            ' ran before the failure were rolled back with it.
            Assert.Equal("1|1", RtcSql("rtc_lync2013fe", "SELECT (SELECT count(*) FROM ContactGroup WHERE OwnerId = 6) || '|' || (SELECT count(*) FROM Delegate WHERE DelegateId = 6)"))
        Finally
            RtcSql("rtc_lync2013fe", "ALTER TABLE PUIDDirectoryGone RENAME TO PUIDDirectory")
        End Try
    End Sub

    <Fact>
    Public Sub ConfiguredTypeMustMatchTheDetectedOne()
        ' The configured type is Lync 2013, but the instance given holds a Lync 2010 database, so
        ' the job aborts with the mismatch message before deleting anything.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() Call New DeleteUserDataProcessor().DeleteData(ServerType.Lync2013, ServerEdition.Standard, LDAP_HOST,
            UserFile("sip:bob@corp.example"), 1, New List(Of String) From {"localhost\lync2010"}, NoInstances, NewWorker(), New DoWorkEventArgs(Nothing)))
        Assert.Equal(DB_MISMATCH_ABORT, ex.Message)
        ' Bob's ResourceDirectory row is untouched, which shows the abort came before any delete.
        Assert.Equal("1", RtcSql("rtc_lync2010", "SELECT count(*) FROM ResourceDirectory WHERE ResourceId = 2"))
    End Sub

    <Fact>
    Public Sub AbortNowStopsTheRunningExportAndReadsCancelled()
        Using form As New frmMain()
            form.Show()
            form.cbxServerType.SelectedIndex = ServerType.Lync2013
            form.cbxServerEdition.SelectedIndex = ServerEdition.Standard
            form.tbxLDAPServer.Text = LDAP_HOST
            ' Two thousand unknown users keep the job running long enough for the second click to
            ' reach it while it is still busy.
            form.lblUserSelectFilePath.Text = UserFile(Enumerable.Repeat("sip:nobody@corp.example", 2000).ToArray())
            form.lblUserSelectionFoundValue.Text = "2000"
            form.tbxExportDBInstance.Text = "localhost\lync2013"
            ' The first click starts the export, and the same button clicked again while the job
            ' runs asks it to stop.
            form.btnExportContactLists.PerformClick()
            form.btnExportContactLists.PerformClick()
            WaitForJobEnd(form)
            Assert.Equal(JOB_STATUS_CANCELLED, form.lblJobStatus.Text)
            Assert.Equal(EXPORT_CONTACT_LIST_BUTTON_TITLE, form.btnExportContactLists.Text)
            ' A not-found count below 2000 shows that the export stopped before it had gone
            ' through every user.
            Assert.InRange(CInt(form.lblExportUsersNotFoundValue.Text), 0, 1999)
        End Using
    End Sub

End Class
