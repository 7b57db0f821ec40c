' Stand-in for WMI (System.Management), which has no host off Windows. It holds only the members
' that HardwareProbe calls and answers each query from a plain text file named by the
' environment variable WMI_STANDIN_FILE: one object a line, its class and then Property=value
' pairs, such as "Win32_LogicalDisk DeviceID=C: VolumeSerialNumber=1A2B3C4D". No file, or no
' line for a class, means no objects.
Imports System.Collections
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Text.RegularExpressions

Namespace System.Management

    Public Class ManagementObjectSearcher
        Private ReadOnly queryText As String

        Public Sub New(ByVal queryString As String)
            queryText = queryString
        End Sub

        ' Understands "SELECT ... FROM Class [WHERE Property='value']".
        Public Function [Get]() As ManagementObjectCollection
            Dim found As New List(Of ManagementObject)
            Dim query As Match = Regex.Match(queryText, "FROM\s+(\w+)(?:\s+WHERE\s+(\w+)\s*=\s*'([^']*)')?", RegexOptions.IgnoreCase)
            Dim path As String = Environment.GetEnvironmentVariable("WMI_STANDIN_FILE")
            If query.Success AndAlso Not String.IsNullOrEmpty(path) AndAlso File.Exists(path) Then
                For Each line As String In File.ReadAllLines(path)
                    Dim fields As String() = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                    If fields.Length = 0 OrElse Not String.Equals(fields(0), query.Groups(1).Value, StringComparison.OrdinalIgnoreCase) Then Continue For
                    Dim item As New ManagementObject()
                    For Each pair As String In fields.Skip(1)
                        Dim equalsAt As Integer = pair.IndexOf("="c)
                        If equalsAt > 0 Then item.Values(pair.Substring(0, equalsAt)) = pair.Substring(equalsAt + 1)
                    Next
                    If query.Groups(2).Success AndAlso Not String.Equals(CStr(item(query.Groups(2).Value)), query.Groups(3).Value, StringComparison.OrdinalIgnoreCase) Then Continue For
                    found.Add(item)
                Next
            End If
            Return New ManagementObjectCollection(found)
        End Function
    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable

        Private ReadOnly items As List(Of ManagementObject)

        Friend Sub New(ByVal found As List(Of ManagementObject))
            items = found
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    Public Class ManagementObject
        Friend ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        ' A property the line does not name reads as Nothing.
        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                Dim value As Object = Nothing
                Values.TryGetValue(propertyName, value)
                Return value
            End Get
        End Property
    End Class

End Namespace
