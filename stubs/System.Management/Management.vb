' Stand-in for the communications server's WMI provider, in place of System.Management: only the
' members that WMIConnection calls. A query is evaluated for real over the instances in the data
' file that the WMI_DATA_FILE environment variable names.
Namespace System.Management

    Public Class ManagementException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>
    ''' A namespace on a host; Connect reads the instances, which only root\cimv2 holds.
    ''' </summary>
    Public Class ManagementScope
        Private ReadOnly path As String
        Friend Instances As List(Of ManagementObject) = Nothing

        Public Sub New(ByVal path As String)
            Me.path = path
        End Sub

        Public ReadOnly Property IsConnected As Boolean
            Get
                Return Instances IsNot Nothing
            End Get
        End Property

        Public Sub Connect()
            Dim dataFile As String = Environment.GetEnvironmentVariable("WMI_DATA_FILE")
            If Not path.EndsWith("\root\cimv2", StringComparison.OrdinalIgnoreCase) OrElse String.IsNullOrEmpty(dataFile) OrElse Not File.Exists(dataFile) Then
                Throw New ManagementException("Invalid namespace " & path)
            End If
            Instances = New List(Of ManagementObject)
            For Each line As String In File.ReadAllLines(dataFile)
                If line.Trim() <> "" AndAlso Not line.StartsWith("#") Then Instances.Add(ManagementObject.Parse(line))
            Next
        End Sub
    End Class

    Public Class ObjectQuery
        Public Property QueryString As String

        Public Sub New(ByVal query As String)
            QueryString = query
        End Sub
    End Class

    Public Class ManagementObjectSearcher
        Private ReadOnly scope As ManagementScope
        Private ReadOnly query As ObjectQuery

        Public Sub New(ByVal scope As ManagementScope, ByVal query As ObjectQuery)
            Me.scope = scope
            Me.query = query
        End Sub

        ''' <summary>
        ''' SELECT * FROM class, with an optional WHERE property = 'value' (WQL escapes \\ and \'
        ''' undone; names and string values compared without regard to case).
        ''' </summary>
        Public Function [Get]() As ManagementObjectCollection
            If Not scope.IsConnected Then scope.Connect()
            ' Unlike real WQL, which also accepts property lists, AND, OR and other operators,
            ' this stub accepts only SELECT * with at most one equality test and throws Invalid
            ' query for anything else.
            Dim m As Match = Regex.Match(query.QueryString, "^\s*SELECT\s+\*\s+FROM\s+(\w+)(?:\s+WHERE\s+(\w+)\s*=\s*'((?:[^'\\]|\\.)*)')?\s*$", RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New ManagementException("Invalid query")
            Dim value As String = Regex.Replace(m.Groups(3).Value, "\\(.)", "$1")
            Return New ManagementObjectCollection(scope.Instances.Where(Function(o) String.Equals(o.ClassName, m.Groups(1).Value, StringComparison.OrdinalIgnoreCase) AndAlso
                (Not m.Groups(2).Success OrElse String.Equals(Convert.ToString(o(m.Groups(2).Value)), value, StringComparison.OrdinalIgnoreCase))).ToList())
        End Function
    End Class

    ''' <summary>
    ''' The real collection implements only the non-generic IEnumerable and also offers Count and
    ''' Dispose; this one enumerates ManagementObject directly and has neither.
    ''' </summary>
    Public Class ManagementObjectCollection
        Implements IEnumerable(Of ManagementObject)

        Private ReadOnly items As List(Of ManagementObject)

        Friend Sub New(ByVal items As List(Of ManagementObject))
            Me.items = items
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of ManagementObject) Implements IEnumerable(Of ManagementObject).GetEnumerator
            Return items.GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' One instance: a data file line of tab-separated fields, the class name and then
    ''' name=value, name:uint32=value or name:uint32[]=value,value.
    ''' </summary>
    Public Class ManagementObject
        Friend ClassName As String
        Private ReadOnly properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Friend Shared Function Parse(ByVal line As String) As ManagementObject
            Dim fields() As String = line.Split(ControlChars.Tab)
            Dim instance As New ManagementObject With {.ClassName = fields(0)}
            For Each field As String In fields.Skip(1)
                Dim name As String = field.Substring(0, field.IndexOf("="c))
                Dim value As String = field.Substring(name.Length + 1)
                If name.EndsWith(":uint32[]") Then
                    instance.properties(name.Split(":"c)(0)) = value.Split(","c).Select(Function(v) UInteger.Parse(v)).ToArray()
                ElseIf name.EndsWith(":uint32") Then
                    instance.properties(name.Split(":"c)(0)) = UInteger.Parse(value)
                Else
                    instance.properties(name) = value
                End If
            Next
            Return instance
        End Function

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                Return GetPropertyValue(propertyName)
            End Get
        End Property

        Public Function GetPropertyValue(ByVal propertyName As String) As Object
            If Not properties.ContainsKey(propertyName) Then Throw New ManagementException("Not found: " & propertyName)
            Return properties(propertyName)
        End Function
    End Class

End Namespace
