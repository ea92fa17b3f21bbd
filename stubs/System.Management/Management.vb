' Stand-in for the .NET Framework's System.Management (WMI), whose queries throw
' NotImplementedException under Mono. Mono loads this assembly in the framework's place when it lies
' beside the exe or in a folder on MONO_PATH. It answers
'     SELECT * FROM <class> [WHERE <property> LIKE '<pattern>' [AND ...]]
' from the instances listed in <class>.txt in the folder named by WMI_STUB_DIR: one instance a line,
' Property=Value pairs separated by tabs; a property a line leaves out is Nothing, as WMI gives an
' unset one. % in a pattern matches any run of characters. Only the members the program calls are
' here.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class ManagementObjectSearcher
    Private ReadOnly sQuery As String

    Public Sub New(ByVal queryString As String)
        sQuery = queryString
    End Sub

    Public Function [Get]() As ManagementObjectCollection
        Dim query As Match = Regex.Match(sQuery, "^\s*SELECT\s+\*\s+FROM\s+(\w+)\s*(?:WHERE\s+(.+))?$", RegexOptions.IgnoreCase)
        If Not query.Success Then Throw New ArgumentException("Unsupported query: " & sQuery)

        Dim patterns As New List(Of KeyValuePair(Of String, Regex))
        For Each condition As String In Regex.Split(query.Groups(2).Value, "\s+AND\s+", RegexOptions.IgnoreCase)
            If condition.Trim() = "" Then Continue For
            Dim likeMatch As Match = Regex.Match(condition, "^\s*(\w+)\s+LIKE\s+'([^']*)'\s*$", RegexOptions.IgnoreCase)
            If Not likeMatch.Success Then Throw New ArgumentException("Unsupported condition: " & condition)
            Dim pattern As String = "^" & Regex.Escape(likeMatch.Groups(2).Value).Replace("%", ".*") & "$"
            patterns.Add(New KeyValuePair(Of String, Regex)(likeMatch.Groups(1).Value, New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)))
        Next

        Dim found As New List(Of ManagementBaseObject)
        Dim sFile As String = Path.Combine(Environment.GetEnvironmentVariable("WMI_STUB_DIR"), query.Groups(1).Value & ".txt")
        For Each line As String In File.ReadAllLines(sFile)
            Dim properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For Each pair As String In line.Split(ControlChars.Tab)
                Dim i As Integer = pair.IndexOf("=")
                If i > 0 Then properties(pair.Substring(0, i)) = pair.Substring(i + 1)
            Next
            If properties.Count > 0 AndAlso patterns.TrueForAll(Function(p) properties.ContainsKey(p.Key) AndAlso p.Value.IsMatch(CStr(properties(p.Key)))) Then
                found.Add(New ManagementObject(properties))
            End If
        Next
        Return New ManagementObjectCollection(found)
    End Function
End Class

Public Class ManagementObjectCollection
    Private ReadOnly objects As List(Of ManagementBaseObject)

    Friend Sub New(ByVal found As List(Of ManagementBaseObject))
        objects = found
    End Sub

    Public Function GetEnumerator() As ManagementObjectEnumerator
        Return New ManagementObjectEnumerator(objects)
    End Function

    Public Class ManagementObjectEnumerator
        Implements IDisposable

        Private ReadOnly objects As List(Of ManagementBaseObject)
        Private index As Integer = -1

        Friend Sub New(ByVal found As List(Of ManagementBaseObject))
            objects = found
        End Sub

        Public ReadOnly Property Current As ManagementBaseObject
            Get
                Return objects(index)
            End Get
        End Property

        Public Function MoveNext() As Boolean
            index += 1
            Return index < objects.Count
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Class

Public Class ManagementBaseObject
    Private ReadOnly properties As Dictionary(Of String, Object)

    Friend Sub New(ByVal values As Dictionary(Of String, Object))
        properties = values
    End Sub

    Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
        Get
            Dim value As Object = Nothing
            properties.TryGetValue(propertyName, value)
            Return value
        End Get
    End Property
End Class

Public Class ManagementObject
    Inherits ManagementBaseObject

    Friend Sub New(ByVal values As Dictionary(Of String, Object))
        MyBase.New(values)
    End Sub
End Class
