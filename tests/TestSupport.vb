' Helpers shared by the tests: a worker and its event arguments as the forms hand them on, a user
' list file, and a look at the directory stand-in through ldapsearch.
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

    Public Function LdapEntry(ByVal uid As String) As String
        Dim psi As New ProcessStartInfo("ldapsearch", "-x -LLL -H ldap://127.0.0.1 -b dc=corp,dc=example (cn=" & uid & ")")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Using p As Process = Process.Start(psi)
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function

End Module
