<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.bgwMigrationJob = New System.ComponentModel.BackgroundWorker()
        Me.pbrDeleteData = New System.Windows.Forms.ProgressBar()
        Me.gbxServerType = New System.Windows.Forms.GroupBox()
        Me.cbxServerType = New System.Windows.Forms.ComboBox()
        Me.gbxServerEdition = New System.Windows.Forms.GroupBox()
        Me.cbxServerEdition = New System.Windows.Forms.ComboBox()
        Me.gbxLDAPServer = New System.Windows.Forms.GroupBox()
        Me.tbxLDAPServer = New System.Windows.Forms.TextBox()
        Me.lblLDAPHostname = New System.Windows.Forms.Label()
        Me.gbxUserMigration = New System.Windows.Forms.GroupBox()
        Me.tclUserMigration = New System.Windows.Forms.TabControl()
        Me.tpgExport = New System.Windows.Forms.TabPage()
        Me.lblExportUsersWithErrorsValue = New System.Windows.Forms.Label()
        Me.lblExportUsersNotFoundValue = New System.Windows.Forms.Label()
        Me.lblExportUsersProcessOkValue = New System.Windows.Forms.Label()
        Me.lblExportUsersWithErrorsHeader = New System.Windows.Forms.Label()
        Me.lblExportUsersNotFoundHeader = New System.Windows.Forms.Label()
        Me.lblExportUsersProcessOkHeader = New System.Windows.Forms.Label()
        Me.lblExportContactsDescription = New System.Windows.Forms.Label()
        Me.pbrExportContacts = New System.Windows.Forms.ProgressBar()
        Me.lblExportDBInstance = New System.Windows.Forms.Label()
        Me.tbxExportDBInstance = New System.Windows.Forms.TextBox()
        Me.btnExportContactLists = New System.Windows.Forms.Button()
        Me.tpgDisable = New System.Windows.Forms.TabPage()
        Me.lblDisableUsersWithErrorsValue = New System.Windows.Forms.Label()
        Me.lblDisableUsersNotFoundValue = New System.Windows.Forms.Label()
        Me.lblDisableUsersProcessOkValue = New System.Windows.Forms.Label()
        Me.lblDisableUsersWithErrorsHeader = New System.Windows.Forms.Label()
        Me.lblDisableUsersNotFoundHeader = New System.Windows.Forms.Label()
        Me.lblDisableUsersProcessOkHeader = New System.Windows.Forms.Label()
        Me.lblDisableUsersDescription = New System.Windows.Forms.Label()
        Me.pbrDisableUsers = New System.Windows.Forms.ProgressBar()
        Me.btnDisableUsers = New System.Windows.Forms.Button()
        Me.tpbDelete = New System.Windows.Forms.TabPage()
        Me.lblDeleteUsersWithErrorsValue = New System.Windows.Forms.Label()
        Me.lblDeleteUsersNotFoundValue = New System.Windows.Forms.Label()
        Me.lblDeleteUsersProcessOkValue = New System.Windows.Forms.Label()
        Me.lblDeleteUsersWithErrorsHeader = New System.Windows.Forms.Label()
        Me.lblDeleteUsersNotFoundHeader = New System.Windows.Forms.Label()
        Me.lblDeleteUsersProcessOkHeader = New System.Windows.Forms.Label()
        Me.pbrValidateDisable = New System.Windows.Forms.ProgressBar()
        Me.lblDeleteDataValidateDisableResult = New System.Windows.Forms.Label()
        Me.btnDeleteDataValidateUsersDisabled = New System.Windows.Forms.Button()
        Me.lblDeleteDataDBInstanceBE = New System.Windows.Forms.Label()
        Me.btnDeleteDataDBRemoveBE = New System.Windows.Forms.Button()
        Me.btnDeleteDataDBAddBE = New System.Windows.Forms.Button()
        Me.lbxDeleteDataDBInstancesBE = New System.Windows.Forms.ListBox()
        Me.tbxDeleteDataDBInstanceBE = New System.Windows.Forms.TextBox()
        Me.btnDeleteDataDBRemoveFE = New System.Windows.Forms.Button()
        Me.btnDeleteDataDBAddFE = New System.Windows.Forms.Button()
        Me.lbxDeleteDataDBInstancesFE = New System.Windows.Forms.ListBox()
        Me.lblDeleteDataDescription = New System.Windows.Forms.Label()
        Me.lblDeleteDataDBInstanceFE = New System.Windows.Forms.Label()
        Me.tbxDeleteDataDBInstanceFE = New System.Windows.Forms.TextBox()
        Me.btnDeleteData = New System.Windows.Forms.Button()
        Me.lblJobStatus = New System.Windows.Forms.Label()
        Me.gbxUserSelection = New System.Windows.Forms.GroupBox()
        Me.lblUserSelectFilePath = New System.Windows.Forms.Label()
        Me.lblUserSelectionDescription2 = New System.Windows.Forms.Label()
        Me.lnkFileGenerator = New System.Windows.Forms.LinkLabel()
        Me.lblUserSelectionDescription1 = New System.Windows.Forms.Label()
        Me.lblUserSelectionFoundValue = New System.Windows.Forms.Label()
        Me.lblUserSelectionFoundHeading = New System.Windows.Forms.Label()
        Me.btnUserSelectLoadExisting = New System.Windows.Forms.Button()
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogLevelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DEBUGToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.INFOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ERRORToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ofdLoadUserList = New System.Windows.Forms.OpenFileDialog()
        Me.ttpMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblBuildType = New System.Windows.Forms.Label()
        Me.lblJobStatusHeader = New System.Windows.Forms.Label()
        Me.gbxServerType.SuspendLayout()
        Me.gbxServerEdition.SuspendLayout()
        Me.gbxLDAPServer.SuspendLayout()
        Me.gbxUserMigration.SuspendLayout()
        Me.tclUserMigration.SuspendLayout()
        Me.tpgExport.SuspendLayout()
        Me.tpgDisable.SuspendLayout()
        Me.tpbDelete.SuspendLayout()
        Me.gbxUserSelection.SuspendLayout()
        Me.mnuMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'bgwMigrationJob
        '
        Me.bgwMigrationJob.WorkerReportsProgress = True
        Me.bgwMigrationJob.WorkerSupportsCancellation = True
        '
        'pbrDeleteData
        '
        Me.pbrDeleteData.Location = New System.Drawing.Point(9, 250)
        Me.pbrDeleteData.Name = "pbrDeleteData"
        Me.pbrDeleteData.Size = New System.Drawing.Size(350, 23)
        Me.pbrDeleteData.TabIndex = 24
        '
        'gbxServerType
        '
        Me.gbxServerType.Controls.Add(Me.cbxServerType)
        Me.gbxServerType.Location = New System.Drawing.Point(8, 27)
        Me.gbxServerType.Name = "gbxServerType"
        Me.gbxServerType.Size = New System.Drawing.Size(157, 66)
        Me.gbxServerType.TabIndex = 20
        Me.gbxServerType.TabStop = False
        Me.gbxServerType.Text = "1) Server Type"
        '
        'cbxServerType
        '
        Me.cbxServerType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxServerType.FormattingEnabled = True
        Me.cbxServerType.Location = New System.Drawing.Point(11, 28)
        Me.cbxServerType.Name = "cbxServerType"
        Me.cbxServerType.Size = New System.Drawing.Size(140, 21)
        Me.cbxServerType.TabIndex = 2
        Me.ttpMain.SetToolTip(Me.cbxServerType, "Choose the server Version")
        '
        'gbxServerEdition
        '
        Me.gbxServerEdition.Controls.Add(Me.cbxServerEdition)
        Me.gbxServerEdition.Location = New System.Drawing.Point(171, 27)
        Me.gbxServerEdition.Name = "gbxServerEdition"
        Me.gbxServerEdition.Size = New System.Drawing.Size(156, 66)
        Me.gbxServerEdition.TabIndex = 21
        Me.gbxServerEdition.TabStop = False
        Me.gbxServerEdition.Text = "2) Server Edition"
        '
        'cbxServerEdition
        '
        Me.cbxServerEdition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxServerEdition.FormattingEnabled = True
        Me.cbxServerEdition.Location = New System.Drawing.Point(6, 28)
        Me.cbxServerEdition.Name = "cbxServerEdition"
        Me.cbxServerEdition.Size = New System.Drawing.Size(140, 21)
        Me.cbxServerEdition.TabIndex = 1
        Me.ttpMain.SetToolTip(Me.cbxServerEdition, "Choose the server Edition")
        '
        'gbxLDAPServer
        '
        Me.gbxLDAPServer.Controls.Add(Me.tbxLDAPServer)
        Me.gbxLDAPServer.Controls.Add(Me.lblLDAPHostname)
        Me.gbxLDAPServer.Location = New System.Drawing.Point(8, 99)
        Me.gbxLDAPServer.Name = "gbxLDAPServer"
        Me.gbxLDAPServer.Size = New System.Drawing.Size(319, 67)
        Me.gbxLDAPServer.TabIndex = 22
        Me.gbxLDAPServer.TabStop = False
        Me.gbxLDAPServer.Text = "3) LDAP Server"
        '
        'tbxLDAPServer
        '
        Me.tbxLDAPServer.Location = New System.Drawing.Point(146, 31)
        Me.tbxLDAPServer.Name = "tbxLDAPServer"
        Me.tbxLDAPServer.Size = New System.Drawing.Size(163, 20)
        Me.tbxLDAPServer.TabIndex = 2
        Me.ttpMain.SetToolTip(Me.tbxLDAPServer, "The LDAP server where the user accounts can be found. For example 'myLDAPServer.corp.example'")
        '
        'lblLDAPHostname
        '
        Me.lblLDAPHostname.AutoSize = True
        Me.lblLDAPHostname.Location = New System.Drawing.Point(8, 34)
        Me.lblLDAPHostname.Name = "lblLDAPHostname"
        Me.lblLDAPHostname.Size = New System.Drawing.Size(139, 13)
        Me.lblLDAPHostname.TabIndex = 0
        Me.lblLDAPHostname.Text = "LDAP IP/Hostname/FQDN:"
        '
        'gbxUserMigration
        '
        Me.gbxUserMigration.Controls.Add(Me.tclUserMigration)
        Me.gbxUserMigration.Enabled = False
        Me.gbxUserMigration.Location = New System.Drawing.Point(333, 27)
        Me.gbxUserMigration.Name = "gbxUserMigration"
        Me.gbxUserMigration.Size = New System.Drawing.Size(386, 330)
        Me.gbxUserMigration.TabIndex = 28
        Me.gbxUserMigration.TabStop = False
        Me.gbxUserMigration.Text = "5) User Migration"
        '
        'tclUserMigration
        '
        Me.tclUserMigration.Controls.Add(Me.tpgExport)
        Me.tclUserMigration.Controls.Add(Me.tpgDisable)
        Me.tclUserMigration.Controls.Add(Me.tpbDelete)
        Me.tclUserMigration.Location = New System.Drawing.Point(5, 19)
        Me.tclUserMigration.Multiline = True
        Me.tclUserMigration.Name = "tclUserMigration"
        Me.tclUserMigration.SelectedIndex = 0
        Me.tclUserMigration.Size = New System.Drawing.Size(374, 305)
        Me.tclUserMigration.TabIndex = 26
        '
        'tpgExport
        '
        Me.tpgExport.Controls.Add(Me.lblExportUsersWithErrorsValue)
        Me.tpgExport.Controls.Add(Me.lblExportUsersNotFoundValue)
        Me.tpgExport.Controls.Add(Me.lblExportUsersProcessOkValue)
        Me.tpgExport.Controls.Add(Me.lblExportUsersWithErrorsHeader)
        Me.tpgExport.Controls.Add(Me.lblExportUsersNotFoundHeader)
        Me.tpgExport.Controls.Add(Me.lblExportUsersProcessOkHeader)
        Me.tpgExport.Controls.Add(Me.lblExportContactsDescription)
        Me.tpgExport.Controls.Add(Me.pbrExportContacts)
        Me.tpgExport.Controls.Add(Me.lblExportDBInstance)
        Me.tpgExport.Controls.Add(Me.tbxExportDBInstance)
        Me.tpgExport.Controls.Add(Me.btnExportContactLists)
        Me.tpgExport.Location = New System.Drawing.Point(4, 22)
        Me.tpgExport.Name = "tpgExport"
        Me.tpgExport.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgExport.Size = New System.Drawing.Size(366, 279)
        Me.tpgExport.TabIndex = 0
        Me.tpgExport.Text = "a) Export Contacts"
        Me.tpgExport.UseVisualStyleBackColor = True
        '
        'lblExportUsersWithErrorsValue
        '
        Me.lblExportUsersWithErrorsValue.Location = New System.Drawing.Point(318, 228)
        Me.lblExportUsersWithErrorsValue.Name = "lblExportUsersWithErrorsValue"
        Me.lblExportUsersWithErrorsValue.Size = New System.Drawing.Size(44, 13)
        Me.lblExportUsersWithErrorsValue.TabIndex = 33
        Me.lblExportUsersWithErrorsValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblExportUsersNotFoundValue
        '
        Me.lblExportUsersNotFoundValue.Location = New System.Drawing.Point(318, 214)
        Me.lblExportUsersNotFoundValue.Name = "lblExportUsersNotFoundValue"
        Me.lblExportUsersNotFoundValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExportUsersNotFoundValue.Size = New System.Drawing.Size(44, 13)
        Me.lblExportUsersNotFoundValue.TabIndex = 32
        Me.lblExportUsersNotFoundValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblExportUsersProcessOkValue
        '
        Me.lblExportUsersProcessOkValue.Location = New System.Drawing.Point(318, 200)
        Me.lblExportUsersProcessOkValue.Name = "lblExportUsersProcessOkValue"
        Me.lblExportUsersProcessOkValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExportUsersProcessOkValue.Size = New System.Drawing.Size(44, 13)
        Me.lblExportUsersProcessOkValue.TabIndex = 31
        Me.lblExportUsersProcessOkValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblExportUsersWithErrorsHeader
        '
        Me.lblExportUsersWithErrorsHeader.AutoSize = True
        Me.lblExportUsersWithErrorsHeader.Location = New System.Drawing.Point(144, 228)
        Me.lblExportUsersWithErrorsHeader.Name = "lblExportUsersWithErrorsHeader"
        Me.lblExportUsersWithErrorsHeader.Size = New System.Drawing.Size(175, 13)
        Me.lblExportUsersWithErrorsHeader.TabIndex = 30
        Me.lblExportUsersWithErrorsHeader.Text = "Users not processed due to errors..."
        '
        'lblExportUsersNotFoundHeader
        '
        Me.lblExportUsersNotFoundHeader.AutoSize = True
        Me.lblExportUsersNotFoundHeader.Location = New System.Drawing.Point(144, 214)
        Me.lblExportUsersNotFoundHeader.Name = "lblExportUsersNotFoundHeader"
        Me.lblExportUsersNotFoundHeader.Size = New System.Drawing.Size(176, 13)
        Me.lblExportUsersNotFoundHeader.TabIndex = 29
        Me.lblExportUsersNotFoundHeader.Text = "Users not found/disabled in AD......."
        '
        'lblExportUsersProcessOkHeader
        '
        Me.lblExportUsersProcessOkHeader.AutoSize = True
        Me.lblExportUsersProcessOkHeader.Location = New System.Drawing.Point(144, 200)
        Me.lblExportUsersProcessOkHeader.Name = "lblExportUsersProcessOkHeader"
        Me.lblExportUsersProcessOkHeader.Size = New System.Drawing.Size(176, 13)
        Me.lblExportUsersProcessOkHeader.TabIndex = 28
        Me.lblExportUsersProcessOkHeader.Text = "Users successfully processed.........."
        '
        'lblExportContactsDescription
        '
        Me.lblExportContactsDescription.Location = New System.Drawing.Point(6, 4)
        Me.lblExportContactsDescription.Name = "lblExportContactsDescription"
        Me.lblExportContactsDescription.Size = New System.Drawing.Size(348, 138)
        Me.lblExportContactsDescription.TabIndex = 27
        Me.lblExportContactsDescription.Text = resources.GetString("lblExportContactsDescription.Text")
        '
        'pbrExportContacts
        '
        Me.pbrExportContacts.Location = New System.Drawing.Point(9, 250)
        Me.pbrExportContacts.Name = "pbrExportContacts"
        Me.pbrExportContacts.Size = New System.Drawing.Size(350, 23)
        Me.pbrExportContacts.TabIndex = 25
        '
        'lblExportDBInstance
        '
        Me.lblExportDBInstance.AutoSize = True
        Me.lblExportDBInstance.Location = New System.Drawing.Point(60, 148)
        Me.lblExportDBInstance.Name = "lblExportDBInstance"
        Me.lblExportDBInstance.Size = New System.Drawing.Size(234, 13)
        Me.lblExportDBInstance.TabIndex = 4
        Me.lblExportDBInstance.Text = "Front End Server (localhost) DB Instance Name:"
        '
        'tbxExportDBInstance
        '
        Me.tbxExportDBInstance.Location = New System.Drawing.Point(63, 165)
        Me.tbxExportDBInstance.Name = "tbxExportDBInstance"
        Me.tbxExportDBInstance.Size = New System.Drawing.Size(246, 20)
        Me.tbxExportDBInstance.TabIndex = 3
        Me.ttpMain.SetToolTip(Me.tbxExportDBInstance, "The Database Instance name of a front end server in your deployment.  For example 'lync2010server.corp.example\rtc'")
        '
        'btnExportContactLists
        '
        Me.btnExportContactLists.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExportContactLists.ForeColor = System.Drawing.Color.DarkGreen
        Me.btnExportContactLists.Location = New System.Drawing.Point(9, 200)
        Me.btnExportContactLists.Name = "btnExportContactLists"
        Me.btnExportContactLists.Size = New System.Drawing.Size(130, 42)
        Me.btnExportContactLists.TabIndex = 2
        Me.btnExportContactLists.Text = "Export Contact Lists"
        Me.btnExportContactLists.UseVisualStyleBackColor = True
        '
        'tpgDisable
        '
        Me.tpgDisable.Controls.Add(Me.lblDisableUsersWithErrorsValue)
        Me.tpgDisable.Controls.Add(Me.lblDisableUsersNotFoundValue)
        Me.tpgDisable.Controls.Add(Me.lblDisableUsersProcessOkValue)
        Me.tpgDisable.Controls.Add(Me.lblDisableUsersWithErrorsHeader)
        Me.tpgDisable.Controls.Add(Me.lblDisableUsersNotFoundHeader)
        Me.tpgDisable.Controls.Add(Me.lblDisableUsersProcessOkHeader)
        Me.tpgDisable.Controls.Add(Me.lblDisableUsersDescription)
        Me.tpgDisable.Controls.Add(Me.pbrDisableUsers)
        Me.tpgDisable.Controls.Add(Me.btnDisableUsers)
        Me.tpgDisable.Location = New System.Drawing.Point(4, 22)
        Me.tpgDisable.Name = "tpgDisable"
        Me.tpgDisable.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgDisable.Size = New System.Drawing.Size(366, 279)
        Me.tpgDisable.TabIndex = 1
        Me.tpgDisable.Text = "b) Disable Users"
        Me.tpgDisable.UseVisualStyleBackColor = True
        '
        'lblDisableUsersWithErrorsValue
        '
        Me.lblDisableUsersWithErrorsValue.Location = New System.Drawing.Point(318, 228)
        Me.lblDisableUsersWithErrorsValue.Name = "lblDisableUsersWithErrorsValue"
        Me.lblDisableUsersWithErrorsValue.Size = New System.Drawing.Size(44, 13)
        Me.lblDisableUsersWithErrorsValue.TabIndex = 39
        Me.lblDisableUsersWithErrorsValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDisableUsersNotFoundValue
        '
        Me.lblDisableUsersNotFoundValue.Location = New System.Drawing.Point(318, 214)
        Me.lblDisableUsersNotFoundValue.Name = "lblDisableUsersNotFoundValue"
        Me.lblDisableUsersNotFoundValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDisableUsersNotFoundValue.Size = New System.Drawing.Size(44, 13)
        Me.lblDisableUsersNotFoundValue.TabIndex = 38
        Me.lblDisableUsersNotFoundValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDisableUsersProcessOkValue
        '
        Me.lblDisableUsersProcessOkValue.Location = New System.Drawing.Point(318, 200)
        Me.lblDisableUsersProcessOkValue.Name = "lblDisableUsersProcessOkValue"
        Me.lblDisableUsersProcessOkValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDisableUsersProcessOkValue.Size = New System.Drawing.Size(44, 13)
        Me.lblDisableUsersProcessOkValue.TabIndex = 37
        Me.lblDisableUsersProcessOkValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDisableUsersWithErrorsHeader
        '
        Me.lblDisableUsersWithErrorsHeader.AutoSize = True
        Me.lblDisableUsersWithErrorsHeader.Location = New System.Drawing.Point(144, 228)
        Me.lblDisableUsersWithErrorsHeader.Name = "lblDisableUsersWithErrorsHeader"
        Me.lblDisableUsersWithErrorsHeader.Size = New System.Drawing.Size(175, 13)
        Me.lblDisableUsersWithErrorsHeader.TabIndex = 36
        Me.lblDisableUsersWithErrorsHeader.Text = "Users not processed due to errors..."
        '
        'lblDisableUsersNotFoundHeader
        '
        Me.lblDisableUsersNotFoundHeader.AutoSize = True
        Me.lblDisableUsersNotFoundHeader.Location = New System.Drawing.Point(144, 214)
        Me.lblDisableUsersNotFoundHeader.Name = "lblDisableUsersNotFoundHeader"
        Me.lblDisableUsersNotFoundHeader.Size = New System.Drawing.Size(176, 13)
        Me.lblDisableUsersNotFoundHeader.TabIndex = 35
        Me.lblDisableUsersNotFoundHeader.Text = "Users not found/disabled in AD......."
        '
        'lblDisableUsersProcessOkHeader
        '
        Me.lblDisableUsersProcessOkHeader.AutoSize = True
        Me.lblDisableUsersProcessOkHeader.Location = New System.Drawing.Point(144, 200)
        Me.lblDisableUsersProcessOkHeader.Name = "lblDisableUsersProcessOkHeader"
        Me.lblDisableUsersProcessOkHeader.Size = New System.Drawing.Size(176, 13)
        Me.lblDisableUsersProcessOkHeader.TabIndex = 34
        Me.lblDisableUsersProcessOkHeader.Text = "Users successfully processed.........."
        '
        'lblDisableUsersDescription
        '
        Me.lblDisableUsersDescription.Location = New System.Drawing.Point(6, 4)
        Me.lblDisableUsersDescription.Name = "lblDisableUsersDescription"
        Me.lblDisableUsersDescription.Size = New System.Drawing.Size(353, 193)
        Me.lblDisableUsersDescription.TabIndex = 26
        Me.lblDisableUsersDescription.Text = resources.GetString("lblDisableUsersDescription.Text")
        '
        'pbrDisableUsers
        '
        Me.pbrDisableUsers.Location = New System.Drawing.Point(9, 250)
        Me.pbrDisableUsers.Name = "pbrDisableUsers"
        Me.pbrDisableUsers.Size = New System.Drawing.Size(350, 23)
        Me.pbrDisableUsers.TabIndex = 25
        '
        'btnDisableUsers
        '
        Me.btnDisableUsers.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDisableUsers.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnDisableUsers.Location = New System.Drawing.Point(9, 200)
        Me.btnDisableUsers.Name = "btnDisableUsers"
        Me.btnDisableUsers.Size = New System.Drawing.Size(130, 42)
        Me.btnDisableUsers.TabIndex = 3
        Me.btnDisableUsers.Text = "Disable Users"
        Me.btnDisableUsers.UseVisualStyleBackColor = True
        '
        'tpbDelete
        '
        Me.tpbDelete.Controls.Add(Me.lblDeleteUsersWithErrorsValue)
        Me.tpbDelete.Controls.Add(Me.lblDeleteUsersNotFoundValue)
        Me.tpbDelete.Controls.Add(Me.lblDeleteUsersProcessOkValue)
        Me.tpbDelete.Controls.Add(Me.lblDeleteUsersWithErrorsHeader)
        Me.tpbDelete.Controls.Add(Me.lblDeleteUsersNotFoundHeader)
        Me.tpbDelete.Controls.Add(Me.lblDeleteUsersProcessOkHeader)
        Me.tpbDelete.Controls.Add(Me.pbrValidateDisable)
        Me.tpbDelete.Controls.Add(Me.lblDeleteDataValidateDisableResult)
        Me.tpbDelete.Controls.Add(Me.btnDeleteDataValidateUsersDisabled)
        Me.tpbDelete.Controls.Add(Me.lblDeleteDataDBInstanceBE)
        Me.tpbDelete.Controls.Add(Me.btnDeleteDataDBRemoveBE)
        Me.tpbDelete.Controls.Add(Me.btnDeleteDataDBAddBE)
        Me.tpbDelete.Controls.Add(Me.lbxDeleteDataDBInstancesBE)
        Me.tpbDelete.Controls.Add(Me.tbxDeleteDataDBInstanceBE)
        Me.tpbDelete.Controls.Add(Me.btnDeleteDataDBRemoveFE)
        Me.tpbDelete.Controls.Add(Me.btnDeleteDataDBAddFE)
        Me.tpbDelete.Controls.Add(Me.lbxDeleteDataDBInstancesFE)
        Me.tpbDelete.Controls.Add(Me.pbrDeleteData)
        Me.tpbDelete.Controls.Add(Me.lblDeleteDataDescription)
        Me.tpbDelete.Controls.Add(Me.lblDeleteDataDBInstanceFE)
        Me.tpbDelete.Controls.Add(Me.tbxDeleteDataDBInstanceFE)
        Me.tpbDelete.Controls.Add(Me.btnDeleteData)
        Me.tpbDelete.Location = New System.Drawing.Point(4, 22)
        Me.tpbDelete.Name = "tpbDelete"
        Me.tpbDelete.Size = New System.Drawing.Size(366, 279)
        Me.tpbDelete.TabIndex = 2
        Me.tpbDelete.Text = "c) Delete Account Data"
        Me.tpbDelete.UseVisualStyleBackColor = True
        '
        'lblDeleteUsersWithErrorsValue
        '
        Me.lblDeleteUsersWithErrorsValue.Location = New System.Drawing.Point(318, 228)
        Me.lblDeleteUsersWithErrorsValue.Name = "lblDeleteUsersWithErrorsValue"
        Me.lblDeleteUsersWithErrorsValue.Size = New System.Drawing.Size(44, 13)
        Me.lblDeleteUsersWithErrorsValue.TabIndex = 47
        Me.lblDeleteUsersWithErrorsValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDeleteUsersNotFoundValue
        '
        Me.lblDeleteUsersNotFoundValue.Location = New System.Drawing.Point(318, 214)
        Me.lblDeleteUsersNotFoundValue.Name = "lblDeleteUsersNotFoundValue"
        Me.lblDeleteUsersNotFoundValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDeleteUsersNotFoundValue.Size = New System.Drawing.Size(44, 13)
        Me.lblDeleteUsersNotFoundValue.TabIndex = 46
        Me.lblDeleteUsersNotFoundValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDeleteUsersProcessOkValue
        '
        Me.lblDeleteUsersProcessOkValue.Location = New System.Drawing.Point(318, 200)
        Me.lblDeleteUsersProcessOkValue.Name = "lblDeleteUsersProcessOkValue"
        Me.lblDeleteUsersProcessOkValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDeleteUsersProcessOkValue.Size = New System.Drawing.Size(44, 13)
        Me.lblDeleteUsersProcessOkValue.TabIndex = 45
        Me.lblDeleteUsersProcessOkValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDeleteUsersWithErrorsHeader
        '
        Me.lblDeleteUsersWithErrorsHeader.AutoSize = True
        Me.lblDeleteUsersWithErrorsHeader.Location = New System.Drawing.Point(144, 228)
        Me.lblDeleteUsersWithErrorsHeader.Name = "lblDeleteUsersWithErrorsHeader"
        Me.lblDeleteUsersWithErrorsHeader.Size = New System.Drawing.Size(175, 13)
        Me.lblDeleteUsersWithErrorsHeader.TabIndex = 44
        Me.lblDeleteUsersWithErrorsHeader.Text = "Users not processed due to errors..."
        '
        'lblDeleteUsersNotFoundHeader
        '
        Me.lblDeleteUsersNotFoundHeader.AutoSize = True
        Me.lblDeleteUsersNotFoundHeader.Location = New System.Drawing.Point(144, 214)
        Me.lblDeleteUsersNotFoundHeader.Name = "lblDeleteUsersNotFoundHeader"
        Me.lblDeleteUsersNotFoundHeader.Size = New System.Drawing.Size(176, 13)
        Me.lblDeleteUsersNotFoundHeader.TabIndex = 43
        Me.lblDeleteUsersNotFoundHeader.Text = "Users not found/disabled in AD......."
        '
        'lblDeleteUsersProcessOkHeader
        '
        Me.lblDeleteUsersProcessOkHeader.AutoSize = True
        Me.lblDeleteUsersProcessOkHeader.Location = New System.Drawing.Point(144, 200)
        Me.lblDeleteUsersProcessOkHeader.Name = "lblDeleteUsersProcessOkHeader"
        Me.lblDeleteUsersProcessOkHeader.Size = New System.Drawing.Size(176, 13)
        Me.lblDeleteUsersProcessOkHeader.TabIndex = 42
        Me.lblDeleteUsersProcessOkHeader.Text = "Users successfully processed.........."
        '
        'pbrValidateDisable
        '
        Me.pbrValidateDisable.Location = New System.Drawing.Point(160, 167)
        Me.pbrValidateDisable.Name = "pbrValidateDisable"
        Me.pbrValidateDisable.Size = New System.Drawing.Size(119, 27)
        Me.pbrValidateDisable.TabIndex = 41
        '
        'lblDeleteDataValidateDisableResult
        '
        Me.lblDeleteDataValidateDisableResult.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDeleteDataValidateDisableResult.Location = New System.Drawing.Point(285, 165)
        Me.lblDeleteDataValidateDisableResult.Name = "lblDeleteDataValidateDisableResult"
        Me.lblDeleteDataValidateDisableResult.Size = New System.Drawing.Size(78, 31)
        Me.lblDeleteDataValidateDisableResult.TabIndex = 40
        Me.lblDeleteDataValidateDisableResult.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnDeleteDataValidateUsersDisabled
        '
        Me.btnDeleteDataValidateUsersDisabled.Location = New System.Drawing.Point(9, 167)
        Me.btnDeleteDataValidateUsersDisabled.Name = "btnDeleteDataValidateUsersDisabled"
        Me.btnDeleteDataValidateUsersDisabled.Size = New System.Drawing.Size(146, 27)
        Me.btnDeleteDataValidateUsersDisabled.TabIndex = 39
        Me.btnDeleteDataValidateUsersDisabled.Text = "Validate Users Are Disabled"
        Me.btnDeleteDataValidateUsersDisabled.UseVisualStyleBackColor = True
        '
        'lblDeleteDataDBInstanceBE
        '
        Me.lblDeleteDataDBInstanceBE.AutoSize = True
        Me.lblDeleteDataDBInstanceBE.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDeleteDataDBInstanceBE.Location = New System.Drawing.Point(184, 76)
        Me.lblDeleteDataDBInstanceBE.Name = "lblDeleteDataDBInstanceBE"
        Me.lblDeleteDataDBInstanceBE.Size = New System.Drawing.Size(177, 13)
        Me.lblDeleteDataDBInstanceBE.TabIndex = 38
        Me.lblDeleteDataDBInstanceBE.Text = "ALL Back-End DB Instance Names:"
        '
        'btnDeleteDataDBRemoveBE
        '
        Me.btnDeleteDataDBRemoveBE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteDataDBRemoveBE.Location = New System.Drawing.Point(338, 118)
        Me.btnDeleteDataDBRemoveBE.Name = "btnDeleteDataDBRemoveBE"
        Me.btnDeleteDataDBRemoveBE.Size = New System.Drawing.Size(20, 20)
        Me.btnDeleteDataDBRemoveBE.TabIndex = 37
        Me.btnDeleteDataDBRemoveBE.Text = "-"
        Me.btnDeleteDataDBRemoveBE.UseVisualStyleBackColor = True
        '
        'btnDeleteDataDBAddBE
        '
        Me.btnDeleteDataDBAddBE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteDataDBAddBE.Location = New System.Drawing.Point(338, 92)
        Me.btnDeleteDataDBAddBE.Name = "btnDeleteDataDBAddBE"
        Me.btnDeleteDataDBAddBE.Size = New System.Drawing.Size(20, 20)
        Me.btnDeleteDataDBAddBE.TabIndex = 36
        Me.btnDeleteDataDBAddBE.TabStop = False
        Me.btnDeleteDataDBAddBE.Text = "+"
        Me.btnDeleteDataDBAddBE.UseVisualStyleBackColor = True
        '
        'lbxDeleteDataDBInstancesBE
        '
        Me.lbxDeleteDataDBInstancesBE.FormattingEnabled = True
        Me.lbxDeleteDataDBInstancesBE.Location = New System.Drawing.Point(188, 118)
        Me.lbxDeleteDataDBInstancesBE.Name = "lbxDeleteDataDBInstancesBE"
        Me.lbxDeleteDataDBInstancesBE.Size = New System.Drawing.Size(147, 43)
        Me.lbxDeleteDataDBInstancesBE.TabIndex = 35
        Me.ttpMain.SetToolTip(Me.lbxDeleteDataDBInstancesBE, "This list should contain ALL Back End Db Instance Names")
        '
        'tbxDeleteDataDBInstanceBE
        '
        Me.tbxDeleteDataDBInstanceBE.Location = New System.Drawing.Point(188, 92)
        Me.tbxDeleteDataDBInstanceBE.Name = "tbxDeleteDataDBInstanceBE"
        Me.tbxDeleteDataDBInstanceBE.Size = New System.Drawing.Size(147, 20)
        Me.tbxDeleteDataDBInstanceBE.TabIndex = 34
        '
        'btnDeleteDataDBRemoveFE
        '
        Me.btnDeleteDataDBRemoveFE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteDataDBRemoveFE.Location = New System.Drawing.Point(160, 118)
        Me.btnDeleteDataDBRemoveFE.Name = "btnDeleteDataDBRemoveFE"
        Me.btnDeleteDataDBRemoveFE.Size = New System.Drawing.Size(20, 20)
        Me.btnDeleteDataDBRemoveFE.TabIndex = 32
        Me.btnDeleteDataDBRemoveFE.Text = "-"
        Me.btnDeleteDataDBRemoveFE.UseVisualStyleBackColor = True
        '
        'btnDeleteDataDBAddFE
        '
        Me.btnDeleteDataDBAddFE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteDataDBAddFE.Location = New System.Drawing.Point(160, 92)
        Me.btnDeleteDataDBAddFE.Name = "btnDeleteDataDBAddFE"
        Me.btnDeleteDataDBAddFE.Size = New System.Drawing.Size(20, 20)
        Me.btnDeleteDataDBAddFE.TabIndex = 31
        Me.btnDeleteDataDBAddFE.TabStop = False
        Me.btnDeleteDataDBAddFE.Text = "+"
        Me.btnDeleteDataDBAddFE.UseVisualStyleBackColor = True
        '
        'lbxDeleteDataDBInstancesFE
        '
        Me.lbxDeleteDataDBInstancesFE.FormattingEnabled = True
        Me.lbxDeleteDataDBInstancesFE.Location = New System.Drawing.Point(9, 118)
        Me.lbxDeleteDataDBInstancesFE.Name = "lbxDeleteDataDBInstancesFE"
        Me.lbxDeleteDataDBInstancesFE.Size = New System.Drawing.Size(147, 43)
        Me.lbxDeleteDataDBInstancesFE.TabIndex = 30
        Me.ttpMain.SetToolTip(Me.lbxDeleteDataDBInstancesFE, "This list should contain ALL Front End Db Instance Names")
        '
        'lblDeleteDataDescription
        '
        Me.lblDeleteDataDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDeleteDataDescription.Location = New System.Drawing.Point(3, 4)
        Me.lblDeleteDataDescription.Name = "lblDeleteDataDescription"
        Me.lblDeleteDataDescription.Size = New System.Drawing.Size(354, 70)
        Me.lblDeleteDataDescription.TabIndex = 9
        Me.lblDeleteDataDescription.Text = resources.GetString("lblDeleteDataDescription.Text")
        '
        'lblDeleteDataDBInstanceFE
        '
        Me.lblDeleteDataDBInstanceFE.AutoSize = True
        Me.lblDeleteDataDBInstanceFE.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDeleteDataDBInstanceFE.Location = New System.Drawing.Point(5, 76)
        Me.lblDeleteDataDBInstanceFE.Name = "lblDeleteDataDBInstanceFE"
        Me.lblDeleteDataDBInstanceFE.Size = New System.Drawing.Size(176, 13)
        Me.lblDeleteDataDBInstanceFE.TabIndex = 8
        Me.lblDeleteDataDBInstanceFE.Text = "ALL Front-End DB Instance Names:"
        '
        'tbxDeleteDataDBInstanceFE
        '
        Me.tbxDeleteDataDBInstanceFE.Location = New System.Drawing.Point(8, 92)
        Me.tbxDeleteDataDBInstanceFE.Name = "tbxDeleteDataDBInstanceFE"
        Me.tbxDeleteDataDBInstanceFE.Size = New System.Drawing.Size(147, 20)
        Me.tbxDeleteDataDBInstanceFE.TabIndex = 7
        '
        'btnDeleteData
        '
        Me.btnDeleteData.Enabled = False
        Me.btnDeleteData.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteData.ForeColor = System.Drawing.Color.DarkRed
        Me.btnDeleteData.Location = New System.Drawing.Point(9, 200)
        Me.btnDeleteData.Name = "btnDeleteData"
        Me.btnDeleteData.Size = New System.Drawing.Size(130, 42)
        Me.btnDeleteData.TabIndex = 4
        Me.btnDeleteData.Text = "Delete User Data"
        Me.btnDeleteData.UseVisualStyleBackColor = True
        '
        'lblJobStatus
        '
        Me.lblJobStatus.AutoSize = True
        Me.lblJobStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblJobStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJobStatus.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblJobStatus.Location = New System.Drawing.Point(530, 358)
        Me.lblJobStatus.Name = "lblJobStatus"
        Me.lblJobStatus.Size = New System.Drawing.Size(47, 15)
        Me.lblJobStatus.TabIndex = 29
        Me.lblJobStatus.Text = "Ready"
        '
        'gbxUserSelection
        '
        Me.gbxUserSelection.Controls.Add(Me.lblUserSelectFilePath)
        Me.gbxUserSelection.Controls.Add(Me.lblUserSelectionDescription2)
        Me.gbxUserSelection.Controls.Add(Me.lnkFileGenerator)
        Me.gbxUserSelection.Controls.Add(Me.lblUserSelectionDescription1)
        Me.gbxUserSelection.Controls.Add(Me.lblUserSelectionFoundValue)
        Me.gbxUserSelection.Controls.Add(Me.lblUserSelectionFoundHeading)
        Me.gbxUserSelection.Controls.Add(Me.btnUserSelectLoadExisting)
        Me.gbxUserSelection.Location = New System.Drawing.Point(12, 180)
        Me.gbxUserSelection.Name = "gbxUserSelection"
        Me.gbxUserSelection.Size = New System.Drawing.Size(315, 177)
        Me.gbxUserSelection.TabIndex = 29
        Me.gbxUserSelection.TabStop = False
        Me.gbxUserSelection.Text = "4) User Selection"
        '
        'lblUserSelectFilePath
        '
        Me.lblUserSelectFilePath.AutoSize = True
        Me.lblUserSelectFilePath.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserSelectFilePath.ForeColor = System.Drawing.Color.Red
        Me.lblUserSelectFilePath.Location = New System.Drawing.Point(7, 102)
        Me.lblUserSelectFilePath.MaximumSize = New System.Drawing.Size(305, 0)
        Me.lblUserSelectFilePath.Name = "lblUserSelectFilePath"
        Me.lblUserSelectFilePath.Size = New System.Drawing.Size(222, 16)
        Me.lblUserSelectFilePath.TabIndex = 12
        Me.lblUserSelectFilePath.Text = "USER LIST FILE NOT LOADED"
        '
        'lblUserSelectionDescription2
        '
        Me.lblUserSelectionDescription2.Location = New System.Drawing.Point(122, 47)
        Me.lblUserSelectionDescription2.Name = "lblUserSelectionDescription2"
        Me.lblUserSelectionDescription2.Size = New System.Drawing.Size(180, 15)
        Me.lblUserSelectionDescription2.TabIndex = 11
        Me.lblUserSelectionDescription2.Text = "to assist you with building this file."
        '
        'lnkFileGenerator
        '
        Me.lnkFileGenerator.AutoSize = True
        Me.lnkFileGenerator.Location = New System.Drawing.Point(7, 47)
        Me.lnkFileGenerator.Name = "lnkFileGenerator"
        Me.lnkFileGenerator.Size = New System.Drawing.Size(117, 13)
        Me.lnkFileGenerator.TabIndex = 9
        Me.lnkFileGenerator.TabStop = True
        Me.lnkFileGenerator.Text = "User List File Generator"
        '
        'lblUserSelectionDescription1
        '
        Me.lblUserSelectionDescription1.Location = New System.Drawing.Point(7, 20)
        Me.lblUserSelectionDescription1.Name = "lblUserSelectionDescription1"
        Me.lblUserSelectionDescription1.Size = New System.Drawing.Size(275, 26)
        Me.lblUserSelectionDescription1.TabIndex = 7
        Me.lblUserSelectionDescription1.Text = "Please specify the file containing the list of sipURI's that you would like to mig" & _
            "rate.  You may wish to use the "
        '
        'lblUserSelectionFoundValue
        '
        Me.lblUserSelectionFoundValue.AutoSize = True
        Me.lblUserSelectionFoundValue.Location = New System.Drawing.Point(246, 155)
        Me.lblUserSelectionFoundValue.Name = "lblUserSelectionFoundValue"
        Me.lblUserSelectionFoundValue.Size = New System.Drawing.Size(0, 13)
        Me.lblUserSelectionFoundValue.TabIndex = 6
        '
        'lblUserSelectionFoundHeading
        '
        Me.lblUserSelectionFoundHeading.AutoSize = True
        Me.lblUserSelectionFoundHeading.Location = New System.Drawing.Point(7, 155)
        Me.lblUserSelectionFoundHeading.Name = "lblUserSelectionFoundHeading"
        Me.lblUserSelectionFoundHeading.Size = New System.Drawing.Size(237, 13)
        Me.lblUserSelectionFoundHeading.TabIndex = 5
        Me.lblUserSelectionFoundHeading.Text = "Number of users found:........................................"
        '
        'btnUserSelectLoadExisting
        '
        Me.btnUserSelectLoadExisting.Location = New System.Drawing.Point(7, 75)
        Me.btnUserSelectLoadExisting.Name = "btnUserSelectLoadExisting"
        Me.btnUserSelectLoadExisting.Size = New System.Drawing.Size(110, 23)
        Me.btnUserSelectLoadExisting.TabIndex = 2
        Me.btnUserSelectLoadExisting.Text = "Load User List File"
        Me.btnUserSelectLoadExisting.UseVisualStyleBackColor = True
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(719, 24)
        Me.mnuMain.TabIndex = 30
        Me.mnuMain.Text = "MenuStrip1"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LogLevelToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'LogLevelToolStripMenuItem
        '
        Me.LogLevelToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DEBUGToolStripMenuItem, Me.INFOToolStripMenuItem, Me.ERRORToolStripMenuItem})
        Me.LogLevelToolStripMenuItem.Name = "LogLevelToolStripMenuItem"
        Me.LogLevelToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.LogLevelToolStripMenuItem.Text = "Log Level"
        '
        'DEBUGToolStripMenuItem
        '
        Me.DEBUGToolStripMenuItem.Name = "DEBUGToolStripMenuItem"
        Me.DEBUGToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.DEBUGToolStripMenuItem.Text = "DEBUG"
        '
        'INFOToolStripMenuItem
        '
        Me.INFOToolStripMenuItem.Checked = True
        Me.INFOToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.INFOToolStripMenuItem.Name = "INFOToolStripMenuItem"
        Me.INFOToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.INFOToolStripMenuItem.Text = "INFO"
        '
        'ERRORToolStripMenuItem
        '
        Me.ERRORToolStripMenuItem.Name = "ERRORToolStripMenuItem"
        Me.ERRORToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.ERRORToolStripMenuItem.Text = "ERROR"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'ofdLoadUserList
        '
        Me.ofdLoadUserList.FileName = "OpenFileDialog1"
        '
        'lblBuildType
        '
        Me.lblBuildType.AutoSize = True
        Me.lblBuildType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBuildType.ForeColor = System.Drawing.Color.Red
        Me.lblBuildType.Location = New System.Drawing.Point(134, 357)
        Me.lblBuildType.Name = "lblBuildType"
        Me.lblBuildType.Size = New System.Drawing.Size(328, 16)
        Me.lblBuildType.TabIndex = 31
        Me.lblBuildType.Text = "DEBUG BUILD - NOT FOR PRODUCTION USE"
        '
        'lblJobStatusHeader
        '
        Me.lblJobStatusHeader.AutoSize = True
        Me.lblJobStatusHeader.Location = New System.Drawing.Point(473, 360)
        Me.lblJobStatusHeader.Name = "lblJobStatusHeader"
        Me.lblJobStatusHeader.Size = New System.Drawing.Size(60, 13)
        Me.lblJobStatusHeader.TabIndex = 32
        Me.lblJobStatusHeader.Text = "Job Status:"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(719, 375)
        Me.Controls.Add(Me.lblJobStatusHeader)
        Me.Controls.Add(Me.lblJobStatus)
        Me.Controls.Add(Me.lblBuildType)
        Me.Controls.Add(Me.gbxUserSelection)
        Me.Controls.Add(Me.gbxUserMigration)
        Me.Controls.Add(Me.gbxServerType)
        Me.Controls.Add(Me.gbxServerEdition)
        Me.Controls.Add(Me.gbxLDAPServer)
        Me.Controls.Add(Me.mnuMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Migration Utilities for Microsoft Users"
        Me.gbxServerType.ResumeLayout(False)
        Me.gbxServerEdition.ResumeLayout(False)
        Me.gbxLDAPServer.ResumeLayout(False)
        Me.gbxLDAPServer.PerformLayout()
        Me.gbxUserMigration.ResumeLayout(False)
        Me.tclUserMigration.ResumeLayout(False)
        Me.tpgExport.ResumeLayout(False)
        Me.tpgExport.PerformLayout()
        Me.tpgDisable.ResumeLayout(False)
        Me.tpgDisable.PerformLayout()
        Me.tpbDelete.ResumeLayout(False)
        Me.tpbDelete.PerformLayout()
        Me.gbxUserSelection.ResumeLayout(False)
        Me.gbxUserSelection.PerformLayout()
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bgwMigrationJob As System.ComponentModel.BackgroundWorker
    Friend WithEvents pbrDeleteData As System.Windows.Forms.ProgressBar
    Friend WithEvents gbxServerType As System.Windows.Forms.GroupBox
    Friend WithEvents gbxServerEdition As System.Windows.Forms.GroupBox
    Friend WithEvents gbxLDAPServer As System.Windows.Forms.GroupBox
    Friend WithEvents tbxLDAPServer As System.Windows.Forms.TextBox
    Friend WithEvents lblLDAPHostname As System.Windows.Forms.Label
    Friend WithEvents gbxUserMigration As System.Windows.Forms.GroupBox
    Friend WithEvents tclUserMigration As System.Windows.Forms.TabControl
    Friend WithEvents tpgExport As System.Windows.Forms.TabPage
    Friend WithEvents btnExportContactLists As System.Windows.Forms.Button
    Friend WithEvents tpgDisable As System.Windows.Forms.TabPage
    Friend WithEvents btnDisableUsers As System.Windows.Forms.Button
    Friend WithEvents tpbDelete As System.Windows.Forms.TabPage
    Friend WithEvents btnDeleteData As System.Windows.Forms.Button
    Friend WithEvents lblExportDBInstance As System.Windows.Forms.Label
    Friend WithEvents tbxExportDBInstance As System.Windows.Forms.TextBox
    Friend WithEvents lblDeleteDataDBInstanceFE As System.Windows.Forms.Label
    Friend WithEvents tbxDeleteDataDBInstanceFE As System.Windows.Forms.TextBox
    Friend WithEvents lblDeleteDataDescription As System.Windows.Forms.Label
    Friend WithEvents gbxUserSelection As System.Windows.Forms.GroupBox
    Friend WithEvents btnUserSelectLoadExisting As System.Windows.Forms.Button
    Friend WithEvents btnDeleteDataDBAddFE As System.Windows.Forms.Button
    Friend WithEvents lbxDeleteDataDBInstancesFE As System.Windows.Forms.ListBox
    Friend WithEvents btnDeleteDataDBRemoveFE As System.Windows.Forms.Button
    Friend WithEvents pbrExportContacts As System.Windows.Forms.ProgressBar
    Friend WithEvents pbrDisableUsers As System.Windows.Forms.ProgressBar
    Friend WithEvents lblUserSelectionFoundValue As System.Windows.Forms.Label
    Friend WithEvents lblUserSelectionFoundHeading As System.Windows.Forms.Label
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LogLevelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DEBUGToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents INFOToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ERRORToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ofdLoadUserList As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblDisableUsersDescription As System.Windows.Forms.Label
    Friend WithEvents lblExportContactsDescription As System.Windows.Forms.Label
    Friend WithEvents lblUserSelectionDescription1 As System.Windows.Forms.Label
    Friend WithEvents cbxServerType As System.Windows.Forms.ComboBox
    Friend WithEvents cbxServerEdition As System.Windows.Forms.ComboBox
    Friend WithEvents ttpMain As System.Windows.Forms.ToolTip
    Friend WithEvents lblJobStatus As System.Windows.Forms.Label
    Friend WithEvents lnkFileGenerator As System.Windows.Forms.LinkLabel
    Friend WithEvents lblBuildType As System.Windows.Forms.Label
    Friend WithEvents lblUserSelectionDescription2 As System.Windows.Forms.Label
    Friend WithEvents lblUserSelectFilePath As System.Windows.Forms.Label
    Friend WithEvents btnDeleteDataDBRemoveBE As System.Windows.Forms.Button
    Friend WithEvents btnDeleteDataDBAddBE As System.Windows.Forms.Button
    Friend WithEvents lbxDeleteDataDBInstancesBE As System.Windows.Forms.ListBox
    Friend WithEvents tbxDeleteDataDBInstanceBE As System.Windows.Forms.TextBox
    Friend WithEvents lblDeleteDataDBInstanceBE As System.Windows.Forms.Label
    Friend WithEvents lblJobStatusHeader As System.Windows.Forms.Label
    Friend WithEvents btnDeleteDataValidateUsersDisabled As System.Windows.Forms.Button
    Friend WithEvents lblDeleteDataValidateDisableResult As System.Windows.Forms.Label
    Friend WithEvents pbrValidateDisable As System.Windows.Forms.ProgressBar
    Friend WithEvents lblExportUsersWithErrorsHeader As System.Windows.Forms.Label
    Friend WithEvents lblExportUsersNotFoundHeader As System.Windows.Forms.Label
    Friend WithEvents lblExportUsersProcessOkHeader As System.Windows.Forms.Label
    Friend WithEvents lblExportUsersProcessOkValue As System.Windows.Forms.Label
    Friend WithEvents lblExportUsersWithErrorsValue As System.Windows.Forms.Label
    Friend WithEvents lblExportUsersNotFoundValue As System.Windows.Forms.Label
    Friend WithEvents lblDisableUsersWithErrorsValue As System.Windows.Forms.Label
    Friend WithEvents lblDisableUsersNotFoundValue As System.Windows.Forms.Label
    Friend WithEvents lblDisableUsersProcessOkValue As System.Windows.Forms.Label
    Friend WithEvents lblDisableUsersWithErrorsHeader As System.Windows.Forms.Label
    Friend WithEvents lblDisableUsersNotFoundHeader As System.Windows.Forms.Label
    Friend WithEvents lblDisableUsersProcessOkHeader As System.Windows.Forms.Label
    Friend WithEvents lblDeleteUsersWithErrorsValue As System.Windows.Forms.Label
    Friend WithEvents lblDeleteUsersNotFoundValue As System.Windows.Forms.Label
    Friend WithEvents lblDeleteUsersProcessOkValue As System.Windows.Forms.Label
    Friend WithEvents lblDeleteUsersWithErrorsHeader As System.Windows.Forms.Label
    Friend WithEvents lblDeleteUsersNotFoundHeader As System.Windows.Forms.Label
    Friend WithEvents lblDeleteUsersProcessOkHeader As System.Windows.Forms.Label
End Class
