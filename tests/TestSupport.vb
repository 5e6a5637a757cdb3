' Helpers shared by the tests: a worker and its event arguments as the forms hand them on, a user
' list file, and a look at the stand-ins' data through ldapsearch and psql.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module TestSupport

    Public Const LDAP_HOST As String = "localhost"

    Public Function NewWorker() As BackgroundWorker
        Return New BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
    End Function

    Public Function UserFile(ParamArray lines() As String) As String
        Dim path As String = IO.Path.GetTempFileName()
        File.WriteAllLines(path, lines)
        Return path
    End Function

    ''' <summary>
    ''' Lets the main window's job run, handling the window's events, until its status leaves Running
    ''' (60 seconds at most).
    ''' </summary>
    Public Sub WaitForJobEnd(ByVal form As frmMain)
        Dim deadline As Date = Now.AddSeconds(60)
        Do While form.lblJobStatus.Text = JOB_IN_PROGRESS AndAlso Now < deadline
            Application.DoEvents()
        Loop
    End Sub

    Public Function LdapEntry(ByVal uid As String) As String
        Return RunTool("ldapsearch", "-x -LLL -H ldap://127.0.0.1 -b dc=corp,dc=example (cn=" & uid & ")")
    End Function

    ''' <summary>
    ''' Runs one statement on a database of the rtc stand-in's PostgreSQL and returns what it printed.
    ''' </summary>
    Public Function RtcSql(ByVal database As String, ByVal statement As String) As String
        Return RunTool("psql", "-h 127.0.0.1 -p 5433 -U postgres -tA -d " & database & " -c """ & statement & """").Trim()
    End Function

    ''' <summary>
    ''' Empties SqlClient's pool of the connections that were closed, then counts this machine's
    ''' connections still open to an rtc stand-in instance's port.
    ''' </summary>
    Public Function OpenSessions(ByVal port As Integer) As Integer
        Data.SqlClient.SqlConnection.ClearAllPools()
        Return RunTool("ss", "-Htn state established dport = :" & port).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length
    End Function

    Private Function RunTool(ByVal tool As String, ByVal arguments As String) As String
        Dim psi As New ProcessStartInfo(tool, arguments)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Using p As Process = Process.Start(psi)
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function

End Module
