''' <summary>
''' Holds the shared enums and fixed strings of the migration utilities: log levels, server versions
''' and editions, job kinds, and the texts for job status, message boxes, form labels, tooltips and
''' the contact export file. The enums have no explicit values, so each member's integer is its
''' position counted from zero. ValidateUserDisabledProcessor receives server type and edition as
''' plain Integers and compares them with these members, so reordering or inserting members changes
''' which integer selects which branch there.
''' </summary>
Public Module Constants
    ''' <summary>
    ''' ERROR is bracketed because Error is a reserved word in Visual Basic; the brackets are not
    ''' part of the member's name.
    ''' </summary>
    Public Enum LogLevel
        DEBUG
        INFO
        [ERROR]
    End Enum

    ''' <summary>
    ''' Ordered oldest to newest, so LCS2005 is 0 and S4B2015 is 4. For Enterprise jobs, Validate
    ''' checks only back-end databases for LCS2005 and OCS2007R2, back-end then front-end for
    ''' Lync2010, and only front-end for Lync2013 and S4B2015.
    ''' </summary>
    Public Enum ServerType
        LCS2005
        OCS2007R2
        Lync2010
        Lync2013
        S4B2015
    End Enum

    ''' <summary>
    ''' Standard is 0 and Enterprise is 1; Validate treats any edition value other than Standard as
    ''' Enterprise.
    ''' </summary>
    Public Enum ServerEdition
        Standard
        Enterprise
    End Enum

    ''' <summary>
    ''' Validate builds the validation job's SummaryCounters and is also passed as the user state
    ''' with each of that job's progress reports.
    ''' </summary>
    Public Enum JobType
        Export
        Disable
        Delete
        Validate
    End Enum

    'Log file
    Public Const LOG_FILE_NAME As String = "MigrationUtilitiesForMicrosoftUsers.txt"
    Public Const USER_LIST_NOT_LOADED As String = "USER LIST FILE NOT LOADED"
    Public Const SIP_PREFIX As String = "sip:"

    'Move to Batch Fw Tool Constants
    Public Const EXPORT_CONTACT_LIST_BUTTON_TITLE As String = "Export Contact Lists"
    Public Const DISABLE_USERS_BUTTON_TITLE As String = "Disable Users"
    Public Const DELETE_USER_DATA_BUTTON_TITLE As String = "Delete User Data"
    Public Const VALIDATE_USERS_DISABLED_BUTTON_TITLE As String = "Validate Users Are Disabled"
    Public Const GENERATE_USER_LIST_BUTTON_TITLE As String = "Generate User List File"

    'Job Status Constants
    Public Const JOB_STATUS_READY As String = "Ready"
    Public Const JOB_STATUS_SUCCESS As String = "Success"
    Public Const JOB_STATUS_CANCELLED As String = "Cancelled"
    Public Const JOB_STATUS_DONE As String = "Done"
    Public Const JOB_STATUS_ERROR As String = "Error! See log."
    Public Const JOB_STATUS_REPLICATION_NOT_COMPLETE As String = "Not complete. Try again soon"
    ''' <summary>
    ''' Same text as DISABLE_VALIDATION_FAILED, which the validation job throws when a user's
    ''' disable has not yet replicated.
    ''' </summary>
    Public Const JOB_STATUS_FAILED_TO_VALIDATE_REPLICATION As String = "Disable Validation Failure"
    Public Const JOB_IN_PROGRESS As String = "Running"
    Public Const JOB_ABORT_NOW As String = "Abort Now"

    'List of the additional first column values
    Public Const ALL_USERS_NO_INPUT_FILE_REQUIRED As String = "All Users - No Input File Required"

    'Message Box Constants
    Public Const MSGBOX_INVALID_DBINSTANCE As String = "Please specify a correct value for the DB Instance Name. Duplicate values are not permitted"
    Public Const MSGBOX_ENTER_VALID_DBINSTANCE As String = "Please specify a correct value for the DB Instance Name"
    Public Const MSGBOX_ADD_FE_BE_SERVERS_BELOW As String = "Please add the Front-End/Back-End servers to the list below"
    Public Const MSGBOX_ADD_FE_BE_SERVERS_ABOVE As String = "Please add the Front-End/Back-End servers to the list above"

    'Main Form Label Constants
    Public Const LABEL_DB_FE_HOST_IP_HEADER As String = "Front-End Hostnames/IP:"
    Public Const LABEL_DB_BE_HOST_IP_HEADER As String = "Back-End Hostnames/IP:"
    Public Const LABEL_DB_FE_INSTANCES_HEADER As String = "ALL Front-End DB Instance Names:"
    Public Const LABEL_DB_BE_INSTANCES_HEADER As String = "ALL Back-End DB Instance Names:"
    Public Const LABEL_EXPORT_DB_FE_INSTANCE_HEADER As String = "Front End Server (localhost) DB Instance Name:"
    Public Const LABEL_EXPORT_DB_BE_INSTANCE_HEADER As String = "Back End Server DB Instance Name:"

    'USF Generator Constants
    Public Const MSGBOX_USFG_MISSING_PARAMS As String = "Please specify the Server Version(1) and LDAP Hostname(3) on the Main form before running the User Selection File Generator."
    Public Const MSGBOX_USFG_INVALID_FILE_NAMES As String = "Please specify Input/Output file names"

    'Error Messages
    Public Const MSGBOX_CONNECTION_ERROR_SEE_LOG As String = "Failed to establish the necessary data connections. See log for details"
    ''' <summary>
    ''' Validate throws this text when the LDAP connection comes back empty, after showing the
    ''' SEE_LOG variant above to the user.
    ''' </summary>
    Public Const MSGBOX_CONNECTION_ERROR As String = "Failed to establish the necessary data connections"
    Public Const MSGBOX_DB_MISMATCH_ERROR As String = "Configured sever type does not match the server type detected. See log for details."
    Public Const DB_MISMATCH_ABORT As String = "Detected database type differed from configured database type...Aborting."
    ''' <summary>
    ''' Ends with a space because setupDBConnections appends the instance name directly, giving for
    ''' example Failed to connect to Database Instance myOCSServer.corp.example\rtc.
    ''' </summary>
    Public Const DB_INSTANCE_CONNECT_ERROR As String = "Failed to connect to Database Instance "
    Public Const MSGBOX_OUTPUT_FILE_LOCKED As String = "Please ensure that the output file is currently not in use by another program. See log for details."
    Public Const MSGBOX_CONTACT_EXPORT_FAILED As String = "Failed to process the Contact Export. See log for details."
    ''' <summary>
    ''' Thrown by ValidateUsersDisabledOnServer at the first user whose disabled flag has not
    ''' replicated, which stops the rest of the validation run.
    ''' </summary>
    Public Const DISABLE_VALIDATION_FAILED As String = "Disable Validation Failure"
    Public Const MSGBOX_FILE_WRITE_ERROR As String = "Error writing to filesystem.  Please verify permissions."
    Public Const MSGBOX_LDAP_CONN_ERROR As String = "Failed to connect with LDAP server."
    Public Const MSGBOX_WMI_CONN_ERROR As String = "Failed to connect to the WMI interface."
    Public Const MSGBOX_FILES_LOCKED As String = "Please ensure that the input/output files are currently not in use by another program."

    'Tooltip Constants

    Public Const TOOLTIP_DB_FE_HOST_IP_LCS As String = "The hostname or IP address of all the LCS 2005 Front-End Servers." + vbCrLf + _
                                                  "E.g. myLCS2005Server.corp.example"
    ''' <summary>
    ''' Each tooltip joins a description and an example with vbCrLf so the example shows on its own
    ''' line. Visual Basic strings have no escape sequences, so \rtc in these examples is a literal
    ''' backslash followed by rtc, the instance part after the host.
    ''' </summary>
    Public Const TOOLTIP_DB_BE_HOST_IP_LCS As String = "The hostname or IP address of all the LCS 2005 Back-End Servers." + vbCrLf + _
                                                  " E.g. myLCS2005Server.corp.example"
    Public Const TOOLTIP_DB_FE_INSTANCES_OCS As String = "The DB Instance Names of all the OCS Front-End Servers." + vbCrLf + _
                                                  "E.g. myOCSServer.corp.example\rtc"
    ''' <summary>
    ''' The asterisk refers to the second line, which notes that rtc is only the default back-end
    ''' instance name.
    ''' </summary>
    Public Const TOOLTIP_DB_BE_INSTANCES_OCS As String = "The DB Instance Names of all the OCS Back-End Servers." + vbCrLf + _
                                                  "E.g. myOCSServer.corp.example\rtc*" + vbCrLf + "*default is rtc, but this may be set during install."
    Public Const TOOLTIP_DB_FE_INSTANCES_LYNC2010_STD As String = "The DB Instance Names of all the Lync 2010 Front-End Servers." + vbCrLf + _
                                                  "E.g. myLync2010Server.corp.example\rtc"
    Public Const TOOLTIP_DB_FE_INSTANCES_LYNC2010_ENT As String = "The DB Instance Names of all the Lync 2010 Front-End Servers." + vbCrLf + _
                                                  " E.g. myLync2010Server.corp.example\rtclocal"
    Public Const TOOLTIP_DB_BE_INSTANCES_LYNC2010 As String = "The DB Instance Names of all the Lync 2010 Back-End Servers." + vbCrLf + _
                                                 " E.g. myLync2010Server.corp.example\rtc*" + vbCrLf + "*default is rtc, but this may be set during install."
    Public Const TOOLTIP_DB_FE_INSTANCES_LYNC2013 As String = "The DB Instance Names of all the Lync 2013 Front-End Servers." + vbCrLf + _
                                                  " E.g. myLync2013Server.corp.example\rtclocal"

    ''' <summary>
    ''' These describe one instance name, matching the single-instance LABEL_EXPORT_DB headers,
    ''' rather than a list of all instances.
    ''' </summary>
    Public Const TOOLTIP_EXPORT_DB_LYNC2010_STD As String = "This should be of the format myLync2010Server.corp.example\rtc"
    Public Const TOOLTIP_EXPORT_DB_LYNC2010_ENT As String = "This should be of the format myLync2010Server.corp.example\rtc*" + vbCrLf + "*default is rtc, but this may be set during install."
    Public Const TOOLTIP_EXPORT_DB_LYNC2013 As String = "This should be of the format myLync2013Server.corp.example\rtclocal"

    'Contact List Export Constants
    Public Const CONTACT_EXPORT_FILE_HEADER As String = "User ID,User Domain,Contact ID,Contact Domain,Nickname,Group Name"
    ''' <summary>
    ''' CONTACT_EXPORT_FILE_HEADER above names six comma-separated columns: user ID, user domain,
    ''' contact ID, contact domain, nickname and group name, in that order. Rows written under it
    ''' need the same six fields in the same order.
    ''' </summary>
    Public Const CONTACT_EXPORT_FILENAME As String = "ExportedContacts.csv"

End Module
