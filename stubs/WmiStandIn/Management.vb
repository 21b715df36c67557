'Stand-in for the framework's System.Management (WMI), which Mono does not implement.
'It holds only what AppExtsn calls, and answers its one query,
'SELECT * FROM Win32_Process WHERE Name='<name>', from the processes really running.

Public Class ManagementScope
    Public Path As String

    Public Sub New(path As String)
        Me.Path = path
    End Sub
End Class

Public Class SelectQuery
    Public QueryString As String

    Public Sub New(queryString As String)
        Me.QueryString = queryString
    End Sub
End Class

Public Class EnumerationOptions
    Public Sub New(context As Object, timeout As TimeSpan, blockSize As Integer, rewindable As Boolean,
                   returnImmediatley As Boolean, useAmendedQualifiers As Boolean, ensureLocatable As Boolean,
                   prototypeOnly As Boolean, directRead As Boolean, enumerateDeep As Boolean)
    End Sub
End Class

Public Class ManagementObject
    Private Props As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(p As Process)
        'Win32_Process names keep ".exe", which Mono's ProcessName drops.
        Props("Name") = p.ProcessName & ".exe"
        Props("ProcessId") = CUInt(p.Id)
    End Sub

    Default Public ReadOnly Property Item(propertyName As String) As Object
        Get
            Return Props(propertyName)
        End Get
    End Property
End Class

Public Class ManagementObjectSearcher
    Private Query As SelectQuery

    Public Sub New(scope As ManagementScope, query As SelectQuery, options As EnumerationOptions)
        Me.Query = query
    End Sub

    'Windows compares process names without regard to case.
    Public Function [Get]() As List(Of ManagementObject)
        Dim strName As String = Mid(Query.QueryString, InStr(1, Query.QueryString, "Name='", CompareMethod.Text) + 6)
        strName = Replace(Replace(Left(strName, InStrRev(strName, "'") - 1), "\'", "'"), "\\", "\")
        Dim Found As New List(Of ManagementObject)
        For Each p As Process In Process.GetProcesses()
            Dim mo As New ManagementObject(p)
            If String.Equals(mo("Name"), strName, StringComparison.OrdinalIgnoreCase) Then Found.Add(mo)
        Next
        Return Found
    End Function
End Class
