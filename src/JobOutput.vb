''' <summary>
''' Writes a job's output files. UserListFileGenerator runs on a BackgroundWorker and opens
''' directory connections. It writes one SIP URI per line, either for every user a connection
''' returns or for each SIP:/DN: line item read from an input file, and it reports percent progress
''' and stops on cancellation. ContactListFileWriter turns roster contact/group pairs into CSV rows
''' in a timestamped file; the file is opened lazily, and a header is written on first use.
''' SummaryCounters tallies per-user outcomes and divides each tally by the server count when it is
''' read.
''' </summary>
Public Class UserListFileGenerator
    ''' <summary>
    ''' Opened by each generateFile call and shared with writeUserBacthToFile and closeOutputFile.
    ''' </summary>
    Dim ulfWriter As IO.StreamWriter
    ''' <summary>
    ''' Created in generateFile; getUsersFromLineItem relies on it, so line items can only be
    ''' processed after the connection step succeeds.
    ''' </summary>
    Dim ldapCon As LDAPConnection = Nothing
    ''' <summary>
    ''' Created only when neither isLync nor isSkype is set; it stays Nothing otherwise, and the
    ''' catch block uses that to tell which connection failed.
    ''' </summary>
    Dim wmiCon As WMIConnection = Nothing
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Returns its count through e.Result. Connection and file failures are logged, shown in a
    ''' message box and rethrown to the caller.
    ''' </summary>
    Public Sub generateFile(ByVal isLync As Boolean, ByVal isSkype As Boolean, ByVal allUsers As Boolean, ByVal inputFilePath As String, ByVal outFilePath As String, ByVal ldapServer As String, ByRef bgwFLG As System.ComponentModel.BackgroundWorker, ByRef e As System.ComponentModel.DoWorkEventArgs)
        'Due to the fact that all users may not be homed on the same Domain/OU, we need to instantiate the class in the class itself, vs doing so in the calling Forms code
        Logger.EnterMethod()
        ' Starts at 0. In all-users mode it is set to the full list size, even after an early
        ' cancel.
        Dim usersproccessed As Integer
        Dim userList As List(Of String)
        Dim batchList As List(Of String) = Nothing
        Dim batchUsers As List(Of String)
        Try
            ' Lync/Skype modes need only LDAP. Otherwise WMI is created first, so a Nothing wmiCon
            ' in the catch means the WMI step failed and a non-Nothing one means LDAP failed.
            If isLync Or isSkype Then
                ldapCon = New LDAPConnection(ldapServer)
            Else
                wmiCon = New WMIConnection
                ldapCon = New LDAPConnection(ldapServer)
            End If
        Catch ex As Exception
            If isLync Or isSkype Then
                Logger.LogError("UserListFileGenerator::generateFile:Failed to connect to LDAP server")
                MsgBox(Constants.MSGBOX_LDAP_CONN_ERROR & ex.Message, MsgBoxStyle.Exclamation)
                Throw ex
            Else
                If wmiCon Is Nothing Then
                    Logger.LogError("UserListFileGenerator::generateFile:Failed to WMI interface  on the localhost." & ex.Message)
                    MsgBox(Constants.MSGBOX_WMI_CONN_ERROR, MsgBoxStyle.Exclamation)
                Else
                    Logger.LogError("UserListFileGenerator::generateFile:Failed to connect with LDAP server" & ex.Message)
                    MsgBox(Constants.MSGBOX_LDAP_CONN_ERROR, MsgBoxStyle.Exclamation)
                End If
                Throw ex
            End If
        End Try
        Try
            ' StreamWriter(path) creates the file or overwrites an existing one.
            ulfWriter = New IO.StreamWriter(outFilePath)
            batchList = Utils.ReadUsersFromFile(inputFilePath)
        Catch ex As Exception
            Logger.LogError("UserListFileGenerator::generateFile:Failed to read/write input/output files. Ensure they aren't in use by another program")
            MsgBox(Constants.MSGBOX_FILES_LOCKED & ex.Message, MsgBoxStyle.Exclamation)
            ' Releases the writer if it was opened before the input read failed, so the output
            ' file is not left open.
            closeOutputFile()
            Throw ex
        End Try
        If allUsers Then
            If isLync Or isSkype Then
                'This function only lists users in Lync
                Logger.LogDebug("UserListFileGenerator::generateFile:Getting all Lync and S4B Users")
                userList = ldapCon.getAllLyncUsers
            Else
                'This function lists all users but includes Lync users as well
                Logger.LogDebug("UserListFileGenerator::generateFile:Getting all non-Lync Users")
                userList = wmiCon.getAllUsersUri
            End If
            Dim ctr As Integer
            ' The counter is 1-based so that ctr / Count is the completed fraction after each
            ' write.
            For ctr = 1 To userList.Count
                If bgwFLG.CancellationPending Then
                    e.Cancel = True
                    Exit For
                End If
                Logger.LogDebug("UserListFileGenerator::generateFile:Writing user out to file: " & userList(ctr - 1))
                ulfWriter.WriteLine(userList(ctr - 1))
                ' Flushing per line means a cancelled run leaves every line written so far on
                ' disk.
                ulfWriter.Flush()
                ' Example: the 3rd of 8 users gives 0.375, which rounds to 0.38, so 38 is
                ' reported. The last user always reports 100.
                bgwFLG.ReportProgress(CInt(Math.Round(ctr / userList.Count, 2, MidpointRounding.AwayFromZero) * 100))
            Next
            usersproccessed = userList.Count

        Else
            Logger.LogDebug("UserListFileGenerator::generateFile:Processing users from input file")
            Dim ctr As Integer
            ' Each input line can expand to zero, one or many URIs.
            For ctr = 1 To batchList.Count

                If bgwFLG.CancellationPending Then
                    e.Cancel = True
                    Exit For
                End If
                Logger.LogDebug("UserListFileGenerator::generateFile:Getting users from line item: " & batchList(ctr - 1))
                batchUsers = getUsersFromLineItem(batchList(ctr - 1))
                ' Counts are summed per line; a URI that appears under two different lines is
                ' written and counted twice.
                usersproccessed += batchUsers.Count
                writeUserBacthToFile(batchUsers)
                bgwFLG.ReportProgress(CInt(Math.Round(ctr / batchList.Count, 2, MidpointRounding.AwayFromZero) * 100))
            Next

        End If
        ' Runs on normal completion and after cancellation, so the writer is closed in both cases.
        closeOutputFile()
        e.Result = usersproccessed
        Logger.ExitMethod()
    End Sub
    Private Sub closeOutputFile()
        If Not IsNothing(ulfWriter) Then ulfWriter.Close()

    End Sub
    ''' <summary>
    ''' Never throws. Parse or lookup errors are logged, and the list built so far is returned,
    ''' possibly empty.
    ''' </summary>
    Private Function getUsersFromLineItem(ByVal lineItem As String) As List(Of String)
        Logger.EnterMethod()
        'A valid line item will be of the following format: SIP:user@domain.com - all users
        ' OR: DN:\OU=users,OU=MyBusiness,DC=contoso,DC=com - all users in that domainDN
        Dim splitStr() As String
        Dim usersInDomainDN() As String
        Dim userslist As List(Of String) = Nothing
        Try
            userslist = New List(Of String)
            splitStr = Split(lineItem, ":")
            ' Needs at least one colon; a line without one is logged and skipped.
            If UBound(splitStr) > 0 Then
                ' UCase makes the prefix case-insensitive, so "sip:" and "dn:" are accepted too.
                Select Case UCase(splitStr(0))
                    Case "SIP"
                        ' Constants.SIP_PREFIX is prepended to the trimmed address, and the URI is
                        ' kept only if ldapCon.isAccountValid returns True for it.
                        Dim userSipUri As String = Constants.SIP_PREFIX & Trim(splitStr(1))
                        If Not userslist.Contains(userSipUri) AndAlso ldapCon.isAccountValid(userSipUri) Then
                            Logger.LogDebug("UserListFileGenerator::getUsersFromLineItem:Account is valid and Enabled in AD. Adding user: " & userSipUri)
                            userslist.Add(userSipUri)
                        End If

                    Case "DN"
                        Logger.LogDebug("UserListFileGenerator::getUsersFromLineItem:Getting SipUri for users in: " & splitStr(1))
                        ' The DN text is trimmed before it is passed to the LDAP lookup.
                        usersInDomainDN = ldapCon.GetUsersInDomainDN(Trim(splitStr(1)))
                        Dim userSipUri As String
                        For Each userSipUri In usersInDomainDN
                            ' Skips Nothing entries and repeats within one DN's result.
                            If Not IsNothing(userSipUri) AndAlso Not userslist.Contains(userSipUri) Then
                                Logger.LogDebug("UserListFileGenerator::getUsersFromLineItem:Found user " & userSipUri & " in DN. Adding to list")
                                userslist.Add(userSipUri)
                            End If
                        Next

                    Case Else
                        Logger.LogError("UserListFileGenerator::getUsersFromLineItem:Invalid Line item in file - ignoring entry: " & lineItem)

                End Select
            Else
                Logger.LogError("UserListFileGenerator::getUsersFromLineItem:Invalid Line item in file - ignoring entry: " & lineItem)
            End If
        Catch ex As Exception
            Logger.LogError("UserListFileGenerator::getUsersFromLineItem:Error while parsing input file or attempting to retrieve sipUri's using DN:")
            Logger.LogError("UserListFileGenerator::getUsersFromLineItem:Exception: " & ex.Message)
        End Try
        Logger.ExitMethod()
        Return userslist
    End Function
    ''' <summary>
    ''' Writes the whole batch, then flushes once rather than per line.
    ''' </summary>
    Private Sub writeUserBacthToFile(ByRef userbatch As List(Of String))
        Dim sipUriStr As String
        For Each sipUriStr In userbatch
            ulfWriter.WriteLine(sipUriStr)
        Next
        ulfWriter.Flush()
    End Sub

End Class

Public Class ContactListFileWriter



    Dim outFileName As String
    Dim outFile As IO.StreamWriter = Nothing

    Public Sub New(ByVal fileName As String)
        ' The suffix runs from the first dot. Example: "contacts.csv" gives ".csv".
        Dim fileSuffix = "." & Mid(fileName, InStr(fileName, ".") + 1)
        ' Drops the last four characters and inserts the current file time. Str puts a leading
        ' space on positive numbers, which Trim removes, so "contacts.csv" becomes "contacts" +
        ' digits + ".csv".
        outFileName = Left(fileName, Len(fileName) - 4) & Trim(Str(Now.ToFileTime)) & fileSuffix

    End Sub

    ''' <summary>
    ''' Opens the file on first use only. AppendText creates the file or appends to it, and the
    ''' header is written once per writer instance.
    ''' </summary>
    Private Function GetOutFile() As IO.StreamWriter
        Try
            If outFile Is Nothing Then
                outFile = IO.File.AppendText(outFileName)
                outFile.WriteLine(Constants.CONTACT_EXPORT_FILE_HEADER)
            End If
            Return outFile
        Catch ex As Exception
            Logger.LogError("ContactListFileWriter::GetOutFile:Error writing to filesystem.  Please verify permissions.")
            Logger.LogError(ex.Message)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Closing is skipped when no row was ever written, since the file was never opened.
    ''' </summary>
    Public Sub Close()
        If (Not IsNothing(outFile)) Then
            outFile.Close()
        End If

    End Sub
    Private Sub OutputMsg(msg As String)

        ' Every row goes through GetOutFile, so the first row also triggers opening the file and
        ' writing the header.
        Dim strmOutFile As IO.StreamWriter = GetOutFile()
        If Not IsNothing(strmOutFile) Then
            strmOutFile.WriteLine(msg)
        Else
            Logger.LogError("ContactListFileWriter::OutputMsg:ERROR writing to Output file")
        End If

    End Sub
    ''' <summary>
    ''' Quotes a value only when it holds a quote or a comma, and doubles inner quotes. Example: a"b
    ''' becomes "a""b" and x,y becomes "x,y". InStr returns positions, and any nonzero Or result
    ''' counts as True.
    ''' </summary>
    Private Function EscapeForCsv(ByVal strToEscape As String) As String
        Dim DELIM As Char = ","c
        Dim QUOTE As Char = """"c
        Dim twoQuotes As String = QUOTE & QUOTE
        If (InStr(strToEscape, QUOTE) Or InStr(strToEscape, DELIM)) Then
            strToEscape = QUOTE + Replace(strToEscape, CStr(QUOTE), twoQuotes) + QUOTE
        End If
        Return strToEscape
    End Function
    Private Sub writeContactPair(ByRef conPair As Migration_Utility_V3.EnduserRoster.contactGroupPair, ByVal ownerUserId As String, ByVal ownerDomain As String)
        ' Produces six columns: owner id, owner domain, contact id, contact domain, an empty
        ' column and the group name.
        OutputMsg(EscapeForCsv(ownerUserId) + "," + EscapeForCsv(ownerDomain) + "," + EscapeForCsv(conPair.getContactUserid()) + "," + EscapeForCsv(conPair.getContactDomain) + ",," + EscapeForCsv(conPair.getGroupName))
    End Sub
    ''' <summary>
    ''' A Nothing roster writes nothing. The flush happens only once the file has been opened by an
    ''' earlier row.
    ''' </summary>
    Public Sub writeUsersContacts(ByRef usrContacts As EnduserRoster)
        If Not usrContacts Is Nothing Then
            Dim conPair As EnduserRoster.contactGroupPair
            For Each conPair In usrContacts.getAllContactGroupPairs
                writeContactPair(conPair, usrContacts.getRosterOwnerUserId, usrContacts.getRosterOwnerDomain)
            Next
            If Not outFile Is Nothing Then
                outFile.Flush()
            End If
        End If
    End Sub
    Public Function GetOutFileName() As String
        Return outFileName
    End Function
End Class

Public Class SummaryCounters
    Private resultType As Constants.JobType
    ''' <summary>
    ''' Stays 1 when the single-argument constructor is used, so the getters return the raw tallies.
    ''' </summary>
    Private serverCount As Integer = 1
    Private processedUsersOKCount As Integer
    Private notFoundUsersCount As Integer
    Private erroredUsersCount As Integer
    Public Enum UserResult
        ProcessedOk
        FailedToProcess
        NotFound
    End Enum

    Public Sub New(ByVal resType As Constants.JobType)
        resultType = resType
        InitCounters()
    End Sub
    Public Sub New(ByVal resType As Constants.JobType, ByVal sCount As Integer)
        resultType = resType
        serverCount = sCount
        InitCounters()
    End Sub
    Private Sub InitCounters()
        processedUsersOKCount = 0
        notFoundUsersCount = 0
        erroredUsersCount = 0
    End Sub
    Public Sub CountResult(result As UserResult)
        Select Case result
            Case UserResult.ProcessedOk
                userProcessedOK()
            Case UserResult.FailedToProcess
                userErrored()
            Case UserResult.NotFound
                userNotFoundDisabled()
            ' Any other value is ignored and no counter changes.
            Case Else

        End Select
    End Sub

    Public Function getProccessedOkCount() As Integer
        ' CInt rounds halves to even. Example: 5 results over 2 servers gives 2.5, which becomes
        ' 2, and 7 over 2 gives 3.5, which becomes 4.
        Return CInt(processedUsersOKCount / serverCount)
    End Function

    Public Function getNotFoundDisabledCount() As Integer
        Return CInt(notFoundUsersCount / serverCount)
    End Function

    Public Function getErroredUsersCount() As Integer
        Return CInt(erroredUsersCount / serverCount)
    End Function

    Public Sub userProcessedOK()
        processedUsersOKCount += 1
    End Sub

    Public Sub userNotFoundDisabled()
        notFoundUsersCount += 1
    End Sub

    Public Sub userErrored()
        erroredUsersCount += 1
    End Sub

    Public Function GetResultType() As Constants.JobType
        Return resultType
    End Function

    Public Function UsersHaveErrors() As Boolean
        ' Tests the raw tally, not the per-server value, so a single error on any server counts.
        If erroredUsersCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function


End Class
