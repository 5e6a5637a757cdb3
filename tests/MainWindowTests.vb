' The main window's own jobs (start, About, server settings, user list, instance lists, log level,
' sample file format), on the forms as the program creates them, under Xvfb.
Public Class MainWindowTests

    <Fact>
    Public Sub StartShowsTitleDescriptionsAndMenu()
        ' The menu check compares the full ordered list of top-level item texts, so adding,
        ' removing or reordering a menu breaks it.
        Using form As New frmMain()
            form.Show()
            Assert.Equal("Migration Utilities for Microsoft Users", form.Text)
            Assert.StartsWith("Exports the contact list", form.lblExportContactsDescription.Text)
            Assert.StartsWith("Disables every user", form.lblDisableUsersDescription.Text)
            Assert.StartsWith("List every rtc database", form.lblDeleteDataDescription.Text)
            Assert.NotNull(form.Icon)
            Assert.Equal({"Edit", "Help"}, form.mnuMain.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsNameAndVersionAndOkCloses()
        Using form As New frmMain()
            form.AboutToolStripMenuItem.PerformClick()
            ' The About form is the default instance from My.Forms, the one the menu item shows.
            ' Clicking OK must dispose it, not just hide it.
            Dim about As frmAbout = Global.Migration_Utility_V3.My.MyProject.Forms.frmAbout
            Assert.True(about.Visible)
            Assert.Equal("Migration Utilities for Microsoft Users", about.lblProductName.Text)
            Assert.Equal("Version 3.0.0", about.lblVersion.Text)
            about.btnOK.PerformClick()
            Assert.True(about.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub ServerSettingsEnableMigrationAndPickInstanceLists()
        Using form As New frmMain()
            form.Show()
            ' Instance-list visibility is checked on the delete tab. The LDAP server text and a
            ' loaded user list are filled in so the migration group can be enabled for each row.
            form.tclUserMigration.SelectedTab = form.tpbDelete
            form.tbxLDAPServer.Text = "localhost"
            form.lblUserSelectFilePath.Text = "users.txt"
            ' type, edition, front-end list shown, back-end list shown
            For Each row In {({0, 0, True, False}), ({0, 1, False, True}), ({2, 1, True, True}), ({3, 1, True, False}), ({4, 0, True, False})}
                form.cbxServerType.SelectedIndex = row(0)
                form.cbxServerEdition.SelectedIndex = row(1)
                Assert.True(form.gbxUserMigration.Enabled)
                Assert.Equal(row(2), form.lbxDeleteDataDBInstancesFE.Visible)
                Assert.Equal(row(3), form.lbxDeleteDataDBInstancesBE.Visible)
            Next
            ' Putting the path label back to USER_LIST_NOT_LOADED disables the group again, so the
            ' label text itself gates migration.
            form.lblUserSelectFilePath.Text = USER_LIST_NOT_LOADED
            Assert.False(form.gbxUserMigration.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub UserListCountsNonEmptyLines()
        ' Four lines with two empty ones give a count of 2, so empty lines are not counted as
        ' users.
        Assert.Equal(2, Utils.ReadUsersFromFile(UserFile("sip:alice@corp.example", "", "sip:bob@corp.example", "")).Count)
    End Sub

    <Fact>
    Public Sub InstanceNamesAreAddedAndRemoved()
        Using form As New frmMain()
            form.Show()
            form.tclUserMigration.SelectedTab = form.tpbDelete
            form.cbxServerType.SelectedIndex = ServerType.Lync2010
            form.cbxServerEdition.SelectedIndex = ServerEdition.Enterprise
            form.tbxLDAPServer.Text = "localhost"
            form.lblUserSelectFilePath.Text = "users.txt"
            ' Adding copies the text box into its list and then empties the box. Removing from the
            ' back-end list needs a selected item, hence SelectedIndex 0 first.
            form.tbxDeleteDataDBInstanceFE.Text = "localhost\lync2013"
            form.btnDeleteDataDBAddFE.PerformClick()
            form.tbxDeleteDataDBInstanceBE.Text = "localhost\lync2010be"
            form.btnDeleteDataDBAddBE.PerformClick()
            Assert.Equal({"localhost\lync2013"}, form.lbxDeleteDataDBInstancesFE.Items.Cast(Of String).ToArray())
            Assert.Equal("", form.tbxDeleteDataDBInstanceFE.Text)
            form.lbxDeleteDataDBInstancesBE.SelectedIndex = 0
            form.btnDeleteDataDBRemoveBE.PerformClick()
            Assert.Empty(form.lbxDeleteDataDBInstancesBE.Items)
        End Using
    End Sub

    <Fact>
    Public Sub LcsExportLeavesNoEmptyInstanceName()
        Using form As New frmMain()
            form.Show()
            form.cbxServerType.SelectedIndex = ServerType.LCS2005
            form.cbxServerEdition.SelectedIndex = ServerEdition.Standard
            form.tbxLDAPServer.Text = LDAP_HOST
            form.lblUserSelectFilePath.Text = UserFile("sip:alice@corp.example", "sip:bob@corp.example")
            ' The found count is set by hand to match the two users in the file before the export
            ' starts.
            form.lblUserSelectionFoundValue.Text = "2"
            form.btnExportContactLists.PerformClick()
            WaitForJobEnd(form)
            Assert.Equal(JOB_STATUS_DONE, form.lblJobStatus.Text)
            ' The LCS export must finish with the done status and leave no empty string in the
            ' front-end instance list.
            Assert.DoesNotContain("", form.lbxDeleteDataDBInstancesFE.Items.Cast(Of String))
        End Using
    End Sub

    <Fact>
    Public Sub LogLevelIsOneChoiceAndFiltersTheLog()
        Using form As New frmMain()
            ' Logging an error first makes sure a log file exists. The newest file by write time
            ' is then taken as this run's log.
            Logger.LogError("LogLevelTest opens the log")
            Dim log As String = Directory.GetFiles(".", "MigrationUtilitiesForMicrosoftUsers*.txt").OrderBy(Function(f) File.GetLastWriteTimeUtc(f)).Last()
            form.DEBUGToolStripMenuItem.PerformClick()
            ' The three level items behave as one choice: picking one unchecks the others.
            Assert.Equal({True, False, False}, {form.DEBUGToolStripMenuItem.Checked, form.INFOToolStripMenuItem.Checked, form.ERRORToolStripMenuItem.Checked})
            Logger.LogDebug("LogLevelTest debug line")
            form.ERRORToolStripMenuItem.PerformClick()
            Logger.LogInfo("LogLevelTest info line")
            form.INFOToolStripMenuItem.PerformClick()
            Assert.Equal({False, True, False}, {form.DEBUGToolStripMenuItem.Checked, form.INFOToolStripMenuItem.Checked, form.ERRORToolStripMenuItem.Checked})
            Dim text As String = File.ReadAllText(log)
            ' The debug line, written while DEBUG was chosen, must carry the [DEBUG] tag within
            ' the 40 characters before it. The info line, written while ERROR was chosen, must be
            ' filtered out of the file.
            Assert.Contains("[DEBUG]", text.Substring(text.IndexOf("LogLevelTest debug line") - 40))
            Assert.DoesNotContain("LogLevelTest info line", text)
        End Using
    End Sub

    <Fact>
    Public Sub SampleFileFormatOpensCentredOverTheGenerator()
        Dim generator As frmUserSelectionGenerator = Global.Migration_Utility_V3.My.MyProject.Forms.frmUserSelectionGenerator
        generator.Show()
        generator.lnkFileGeneratorViewSample.Links(0).Enabled = True
        ' The link handler is private, so it is called through reflection with a click event for
        ' the first link, which was just enabled.
        GetType(frmUserSelectionGenerator).GetMethod("lnkFileGeneratorViewSample_LinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(generator, {generator.lnkFileGeneratorViewSample, New LinkLabelLinkClickedEventArgs(generator.lnkFileGeneratorViewSample.Links(0))})
        Dim sample As frmSampleFileFormat = Global.Migration_Utility_V3.My.MyProject.Forms.frmSampleFileFormat
        Assert.True(sample.Visible)
        ' The sample form must be centred horizontally over the generator. For example, with
        ' generator Left 100, Width 600 and sample Width 400, the expected Left is 100 + (600 −
        ' 400) \ 2 = 200.
        Assert.Equal(generator.Left + (generator.Width - sample.Width) \ 2, sample.Left, 1)
        Assert.StartsWith("sip:testUser@corp.example", sample.rtbxSampleFileFormat.Text)
        sample.Close()
        generator.Close()
    End Sub

End Class
