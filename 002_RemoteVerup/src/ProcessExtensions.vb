' Finds a process's parent by querying WMI's Win32_Process class for the ParentProcessId of a
' given process ID, then opens that ID as a Process through an extension method.
Imports System.Management

''' <summary>
''' Windows専用のProcess拡張クラス
''' </summary>
Public Module ProcessExtensions

    ''' <summary>
    ''' 親プロセスのIDを返す
    ''' </summary>
    Private Function GetParentProcessId(ByVal pid As Integer) As Integer

        Dim id As Integer
        Dim query As String = _
            String.Format( _
                "SELECT ParentProcessId FROM Win32_Process" + _
                " WHERE ProcessId = {0}", pid)

        Using searcher As New ManagementObjectSearcher("root\CIMV2", query)
            Using enumerator As ManagementObjectCollection.ManagementObjectEnumerator = searcher.Get().GetEnumerator()
                ' If no process has this ID, the query returns no rows, and an
                ' ApplicationException is raised instead of returning a default ID.
                If Not enumerator.MoveNext() Then
                    Throw New ApplicationException("Couldn't Get ParrentProcessId.")
                End If
                Dim obj As ManagementBaseObject = enumerator.Current
                ' The WMI property is a UInt32, which CInt converts to Integer.
                id = CInt(obj("ParentProcessId"))
            End Using
        End Using

        Return id

    End Function

    ''' <summary>
    ''' 親プロセスのProcessを返す
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Parent(ByVal this As System.Diagnostics.Process) As System.Diagnostics.Process

        Dim id As Integer = GetParentProcessId(this.Id)
        ' GetProcessById throws ArgumentException when no process with the parent ID is still
        ' running.
        Return System.Diagnostics.Process.GetProcessById(id)

    End Function

End Module
