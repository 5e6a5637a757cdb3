''' <summary>
''' Helper functions that strip a SIP prefix from an address, check that a database connection
''' object's class matches the configured server type, and load a user list file into a list of
''' strings. They share no state, and verifyDBType and ReadUsersFromFile report problems through
''' Logger.
''' </summary>
Module Utils
    Public Function RemoveSIPPrefix(ByVal sipURI As String) As String
        If sipURI Is Nothing Then
            Logger.ExitMethod()
            Return Nothing
        Else
            Dim strippedUri As String
            ' Left copes with addresses shorter than four characters. Lowercasing lets a prefix in
            ' any letter case be stripped when its lowercase form equals Constants.SIP_PREFIX.
            If Constants.SIP_PREFIX = Left(sipURI, 4).ToLower() Then
                strippedUri = sipURI.Remove(0, 4)
            Else
                strippedUri = sipURI
            End If
            Return strippedUri
        End If
    End Function

    Public Function verifyDBType(ByVal svrType As Integer, ByRef dbCon As CommSvrDbConnection) As Boolean
        ' The first TypeOf test that matches decides the type. If none matches, detectedType keeps
        ' the enum's default zero value and is compared as that.
        Dim detectedType As Constants.ServerType
        If TypeOf dbCon Is S4b2015DbConnection Then
            detectedType = Constants.ServerType.S4B2015
        ElseIf TypeOf dbCon Is Lync2013DbConnection Then
            detectedType = Constants.ServerType.Lync2013
        ElseIf TypeOf dbCon Is Lync2010DbConnection Then
            detectedType = Constants.ServerType.Lync2010
        ElseIf TypeOf dbCon Is OcsDbConnection Then
            detectedType = Constants.ServerType.OCS2007R2
        ElseIf TypeOf dbCon Is LcsDbConnection Then
            detectedType = Constants.ServerType.LCS2005
        End If
        If detectedType = svrType Then
            Return True
        Else
            Logger.LogError("Utils::verifyDBType:Configured Server Type is: " & CType(svrType, Constants.ServerType).ToString & " but detected Server Type: " & detectedType.ToString)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing when the file does not exist. Only lines that are exactly empty are skipped,
    ''' so lines holding just spaces are kept. Read errors are logged and rethrown.
    ''' </summary>
    Public Function ReadUsersFromFile(ByVal filePath As Object) As List(Of String)
        Dim userList As Object = Nothing
        Try
            If IO.File.Exists(filePath) Then
                Dim fileLines() As String = IO.File.ReadAllLines(filePath)
                userList = New List(Of String)
                For Each line As String In fileLines
                    If line <> "" Then
                        userList.Add(line)
                    End If
                Next
            End If
        Catch ex As Exception
            Logger.LogError("Failed to read user list file. Exception: " & ex.Message)
            Throw ex
        End Try
        Return userList
    End Function
End Module
