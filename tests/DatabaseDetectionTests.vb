' The rtc database stand-in as DbConnectionFactory finds it: each flavour's instance gives its
' connection class, and an unknown instance gives Nothing.
Public Class DatabaseDetectionTests

    ''' <summary>
    ''' The last two rows use the same instance and differ only in the ServerType argument, so the
    ''' connection class is chosen by that argument.
    ''' </summary>
    <Theory>
    <InlineData("localhost\lcs", ServerType.LCS2005, GetType(LcsDbConnection))>
    <InlineData("localhost\ocs", ServerType.OCS2007R2, GetType(OcsDbConnection))>
    <InlineData("localhost\lync2010", ServerType.Lync2010, GetType(Lync2010DbConnection))>
    <InlineData("localhost\lync2013", ServerType.Lync2013, GetType(Lync2013DbConnection))>
    <InlineData("localhost\lync2013", ServerType.S4B2015, GetType(S4b2015DbConnection))>
    Public Sub EachFlavourIsDetected(ByVal instance As String, ByVal type As ServerType, ByVal expected As Type)
        Dim con As CommSvrDbConnection = New DbConnectionFactory().GetCommSvrDbCon(instance, type)
        Assert.IsType(expected, con)
        Assert.True(con.CheckConnection())
        ' Dave has resource id 4 in each flavour's database.
        Assert.Equal(4, con.GetResourceIdForUser("Dave@corp.example"))
        con.Close()
    End Sub

    <Fact>
    Public Sub UnknownInstanceGivesNothing()
        ' An instance that is not served gives Nothing rather than an exception.
        Assert.Null(New DbConnectionFactory().GetCommSvrDbCon("localhost\nosuch", ServerType.Lync2013))
    End Sub

End Class
