' Stand-in for WMI, which Mono lacks. GetObject("winmgmts:...") returns a service whose ExecQuery
' keeps the Win32_PNPEntity rows of a plain device table that fit the query's Where clause
' (conditions "Field = 'text'" and "Field like 'pattern'" joined by and). The table has one device a
' line: ClassGuid, DeviceID, Name, in devices.txt in the working folder.
Module Wmi

    Public Const WmiDeviceTable As String = "devices.txt"

    Public Function GetObject(ByVal PathName As String) As Object
        Return New WmiService()
    End Function

End Module

Public Class WmiService

    Public Function ExecQuery(ByVal query As String) As Object
        Dim where As String = query.Substring(query.IndexOf(" where ", StringComparison.OrdinalIgnoreCase))
        Dim conditions As MatchCollection = Regex.Matches(where, "(\w+)\s*(=|like)\s*'([^']*)'", RegexOptions.IgnoreCase)
        Dim rows As New List(Of WmiObject)
        If Not File.Exists(WmiDeviceTable) Then
            Return rows
        End If
        For Each line As String In File.ReadAllLines(WmiDeviceTable)
            Dim f() As String = line.Split(New Char() {","c}, 3)
            If f.Length = 3 Then
                Dim row As New WmiObject
                row.Fields("ClassGuid") = f(0).Trim()
                row.Fields("DeviceID") = f(1).Trim()
                row.Fields("Name") = f(2).Trim()
                If conditions.Cast(Of Match)().All(Function(c) Fits(row.Fields(c.Groups(1).Value), c)) Then
                    rows.Add(row)
                End If
            End If
        Next
        Return rows
    End Function

    Private Shared Function Fits(ByVal value As String, ByVal c As Match) As Boolean
        If c.Groups(2).Value = "=" Then
            Return String.Equals(value, c.Groups(3).Value, StringComparison.OrdinalIgnoreCase)
        End If
        Dim pattern As String = Regex.Escape(c.Groups(3).Value).Replace("%", ".*").Replace("_", ".")
        Return Regex.IsMatch(value, "^" & pattern & "$", RegexOptions.IgnoreCase)
    End Function

End Class

Public Class WmiObject

    Public ReadOnly Fields As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public ReadOnly Property Name() As String
        Get
            Return Fields("Name")
        End Get
    End Property

    Public ReadOnly Property DeviceID() As String
        Get
            Return Fields("DeviceID")
        End Get
    End Property

End Class
