' Stand-in for the framework's System.Management (WMI), which can't be had off Windows. It holds
' only what ProcessorDetector calls and answers the WQL that it sends,
' "SELECT p1, p2 FROM Class [WHERE Prop = 'value']", from the repository file named by the
' environment variable WMI_REPOSITORY: one section per instance headed [ClassName], then
' Name=Value lines; lines starting with ";" are comments. Class names, property names and keywords
' match regardless of case; values are returned as text, in the repository's spelling.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace System.Management

    Public Class SelectQuery
        Public Sub New(queryString As String)
            Me.QueryString = queryString
        End Sub

        Public ReadOnly Property QueryString As String
    End Class

    Public Class ManagementObjectSearcher
        Implements IDisposable

        Private ReadOnly query As SelectQuery

        Public Sub New(query As SelectQuery)
            Me.query = query
        End Sub

        Public Sub New(queryString As String)
            Me.New(New SelectQuery(queryString))
        End Sub

        ''' <summary>
        ''' Reads the repository anew on each call. A query of another form, or a repository that
        ''' can't be read, throws.
        ''' </summary>
        Public Function [Get]() As ManagementObjectCollection
            Dim m As Match = Regex.Match(query.QueryString,
                "^\s*SELECT\s+(\w+(?:\s*,\s*\w+)*)\s+FROM\s+(\w+)(?:\s+WHERE\s+(\w+)\s*=\s*'([^']*)')?\s*$",
                RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New ArgumentException("Invalid query: " & query.QueryString)

            Dim repository As String = Environment.GetEnvironmentVariable("WMI_REPOSITORY")
            If String.IsNullOrEmpty(repository) Then Throw New InvalidOperationException("WMI_REPOSITORY is not set.")

            Dim instances As New List(Of Dictionary(Of String, PropertyData))
            Dim instance As Dictionary(Of String, PropertyData) = Nothing

            For Each line As String In File.ReadAllLines(repository)
                line = line.Trim()
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    instance = Nothing
                    If String.Equals(line.Substring(1, line.Length - 2).Trim(), m.Groups(2).Value, StringComparison.OrdinalIgnoreCase) Then
                        instance = New Dictionary(Of String, PropertyData)(StringComparer.OrdinalIgnoreCase)
                        instances.Add(instance)
                    End If
                ElseIf instance IsNot Nothing AndAlso line.Contains("=") AndAlso Not line.StartsWith(";") Then
                    Dim equals As Integer = line.IndexOf("=")
                    Dim name As String = line.Substring(0, equals).Trim()
                    instance(name) = New PropertyData(name, line.Substring(equals + 1).Trim())
                End If
            Next

            If m.Groups(3).Success Then
                instances = instances.Where(Function(i) i.ContainsKey(m.Groups(3).Value) AndAlso
                    String.Equals(CStr(i(m.Groups(3).Value).Value), m.Groups(4).Value, StringComparison.OrdinalIgnoreCase)).ToList()
            End If

            ' A selected property that the instance lacks comes back with the value Nothing.
            Dim selected As String() = Regex.Split(m.Groups(1).Value, "\s*,\s*")
            Return New ManagementObjectCollection(instances.Select(Function(i) New ManagementObject(selected.Select(
                Function(name) If(i.ContainsKey(name), i(name), New PropertyData(name, Nothing))).ToList())).ToList())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable, IDisposable

        Private ReadOnly objects As List(Of ManagementObject)

        Friend Sub New(objects As List(Of ManagementObject))
            Me.objects = objects
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return objects.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return objects.GetEnumerator()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementObject
        Friend Sub New(properties As List(Of PropertyData))
            Me.Properties = properties
        End Sub

        Public ReadOnly Property Properties As List(Of PropertyData)

        ''' <summary>A property that the query did not select throws, as WMI's "Not found".</summary>
        Default Public ReadOnly Property Item(propertyName As String) As Object
            Get
                Dim found As PropertyData = Properties.Find(Function(p) String.Equals(p.Name, propertyName, StringComparison.OrdinalIgnoreCase))
                If found Is Nothing Then Throw New ArgumentException("Not found: " & propertyName)
                Return found.Value
            End Get
        End Property
    End Class

    Public Class PropertyData
        Friend Sub New(name As String, value As Object)
            Me.Name = name
            Me.Value = value
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Value As Object
    End Class
End Namespace
