' Writes timestamped log lines to a file named after the time it was first opened. The file is
' opened lazily on the first message, under a lock, and flushed after every line. The module-level
' level decides which of LogDebug, LogInfo and LogError reach LogMsg, and EnterMethod and
' ExitMethod add debug trace lines naming their caller. Teardown writes a footer and closes the
' file.
Imports System.Reflection
Imports System.Threading

Public Module Logger

#Region "Private Members"

    Private logFileName As String
    Private logFile As System.IO.TextWriter = Nothing
    Private level As logLevel = logLevel.logInfo
    Private theLock As New Object()

    ''' <summary>
    ''' Drops the last four characters of LOG_FILE_NAME, appends the current time as a Windows file
    ''' time, and re-adds everything after the first dot; for a name like app.log this gives app,
    ''' then the digits, then .log. Trim$ removes the leading space that Str adds to non-negative
    ''' numbers.
    ''' </summary>
    Private Function GenerateLogFileName()
        Dim logFileEnd As String = "." & Mid$(Constants.LOG_FILE_NAME, InStr(Constants.LOG_FILE_NAME, ".") + 1)

        logFileName = Left$(Constants.LOG_FILE_NAME, Len(Constants.LOG_FILE_NAME) - 4) & Trim$(Str(Now.ToFileTime()))
        Return logFileName & logFileEnd
    End Function

#End Region

#Region "Public Functions"
    ''' <summary>
    ''' A value outside the three enum members leaves the current level unchanged.
    ''' </summary>
    Public Sub SetLogLevel(ByVal mylevel As logLevel)

        Select Case mylevel
            Case logLevel.logDebug
                level = logLevel.logDebug
            Case logLevel.logError
                level = logLevel.logError
            Case logLevel.logInfo
                level = logLevel.logInfo
        End Select
    End Sub

    Public Sub LogCounters(ByVal counters As SummaryCounters)
        LogWriteLine(vbNewLine)
        LogWriteLine("-------- Job Summary ----------")
        LogWriteLine(vbTab & "Users successfully processed:      " & counters.getProccessedOkCount())
        LogWriteLine(vbTab & "Users not found:                   " & counters.getNotFoundDisabledCount())
        LogWriteLine(vbTab & "Users not processed due to errors: " & counters.getErroredUsersCount())
    End Sub

    ''' <summary>
    ''' logFile is not reset to Nothing after closing, so this has to be the last Logger call.
    ''' </summary>
    Public Sub Teardown()
        If Not IsNothing(logFile) Then
            logFile.WriteLine("<<------------------- " & Date.Now & " -------------------<<" & vbCrLf)
            logFile.Close()
        End If
    End Sub

    Private Sub LogMsg(ByVal msg As String)
        SyncLock (theLock)
            ' The log file is opened under the lock, so two threads' first messages share one writer.
            Dim tWriter As System.IO.TextWriter = GetLogFile()
            If Not IsNothing(tWriter) Then
                tWriter.WriteLine(msg)
                tWriter.Flush()
            End If
        End SyncLock

    End Sub

    ''' <summary>
    ''' If opening fails, a message box is shown and logFile stays Nothing, so LogMsg skips the line
    ''' and the next message tries again with a new file name.
    ''' </summary>
    Private Function GetLogFile() As System.IO.StreamWriter
        Try
            If IsNothing(logFile) Then
                logFile = System.IO.File.AppendText(GenerateLogFileName)
                logFile.WriteLine(">>--------------------- Version: " & Windows.Forms.Application.ProductVersion & " -------------------->>")
                logFile.WriteLine(">>------------------- " & DateTime.Now & " ------------------->>")
            End If
        Catch ex As Exception
            MsgBox(Constants.MSGBOX_FILE_WRITE_ERROR & ex.Message)
        End Try
        Return logFile
    End Function

    Public Sub LogDebug(ByVal msg As String)
        If level = logLevel.logDebug Then
            LogMsg("[" & DateTime.Now & "][" & "DEBUG" & "]" & "[Thread-" & Thread.CurrentThread.ManagedThreadId.ToString() & "] " & msg)
        End If
    End Sub

    ''' <summary>
    ''' Levels are compared by equality, not by order: logInfo lets info and error lines through,
    ''' logDebug lets everything through, and logError lets only LogError through.
    ''' </summary>
    Public Sub LogInfo(ByVal msg As String)
        If level = logLevel.logInfo Or level = logLevel.logDebug Then
            LogMsg("[" & DateTime.Now & "][" & "INFOO" & "]" & "[Thread-" & Thread.CurrentThread.ManagedThreadId.ToString() & "] " & msg)
        End If
    End Sub

    Public Sub LogError(ByVal msg As String)
        LogMsg("[" & DateTime.Now & "][" & "ERROR" & "]" & "[Thread-" & Thread.CurrentThread.ManagedThreadId.ToString() & "] " & msg)
    End Sub

    Public Sub LogWriteLine(ByVal msg As String)
        LogMsg(msg)
    End Sub

    ''' <summary>
    ''' StackFrame(1) is the frame of the method that called EnterMethod, so the logged name is the
    ''' caller's; the frame is built even when debug logging is off.
    ''' </summary>
    Sub EnterMethod()
        Dim t As New StackFrame(1)
        Dim m As MethodBase = t.GetMethod()
        Dim name As String = m.Name
        Dim ns As String = m.ReflectedType.FullName

        LogDebug("Enter >> " & ns & "." & name)
    End Sub

    Sub ExitMethod()
        Dim t As New StackFrame(1)
        Dim m As MethodBase = t.GetMethod()
        Dim name As String = m.Name
        Dim ns As String = m.ReflectedType.FullName

        LogDebug("Exit >> " & ns & "." & name)
    End Sub
#End Region
    Public Enum logLevel
        logInfo
        logError
        logDebug
    End Enum

End Module
