' Stand-in for Windows Management Instrumentation (System.Management), which Mono does not
' implement. It answers the two queries Tutor400 makes, "select * from Win32_Share" and
' "select * from Win32_Process where ProcessID = 'n'", from this machine: the shares are the
' in-process share list of stubs/Win32 (Name, Path, Type 0 for a folder), the processes are those
' under /proc, and a process's GetOwner gives the login name of its user id (/etc/passwd) and this
' machine's name as the domain.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace System.Management

    Public Class ObjectQuery
        Public ReadOnly QueryString As String

        Public Sub New(ByVal sQuery As String)
            QueryString = sQuery
        End Sub
    End Class

    Public Class ManagementClass
        Public ReadOnly ClassName As String

        Public Sub New(ByVal sClassName As String)
            ClassName = sClassName
        End Sub
    End Class

    Public Class ManagementObjectSearcher
        Private ReadOnly m_sQuery As String

        Public Sub New(ByVal sQuery As String)
            m_sQuery = sQuery
        End Sub

        Public Sub New(ByVal oQuery As ObjectQuery)
            m_sQuery = oQuery.QueryString
        End Sub

        ''' <summary>The objects of the query's class, filtered by its one "where Name = 'value'".</summary>
        Public Function [Get]() As ManagementObjectCollection
            Dim oMatch As Match = Regex.Match(m_sQuery, "from\s+(\w+)(?:\s+where\s+(\w+)\s*=\s*'?([^']*)'?)?\s*$", RegexOptions.IgnoreCase)
            Dim colFound As New ManagementObjectCollection()
            If Not oMatch.Success Then Throw New ArgumentException("Query not understood: " & m_sQuery)
            For Each oObject As ManagementObject In Instances(oMatch.Groups(1).Value)
                If Not oMatch.Groups(2).Success OrElse String.Equals(CStr(oObject(oMatch.Groups(2).Value)), oMatch.Groups(3).Value.Trim(), StringComparison.OrdinalIgnoreCase) Then
                    colFound.Add(oObject)
                End If
            Next
            Return colFound
        End Function

        Private Shared Function Instances(ByVal sClassName As String) As List(Of ManagementObject)
            Dim lst As New List(Of ManagementObject)
            If sClassName.Equals("Win32_Share", StringComparison.OrdinalIgnoreCase) Then
                SyncLock NetShares.Shares
                    For Each oShare As KeyValuePair(Of String, String) In NetShares.Shares
                        lst.Add(New ManagementObject(New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
                            {"Name", oShare.Key}, {"Path", oShare.Value}, {"Type", 0UI}}))
                    Next
                End SyncLock
            ElseIf sClassName.Equals("Win32_Process", StringComparison.OrdinalIgnoreCase) Then
                For Each sDir As String In Directory.GetDirectories("/proc")
                    Dim iPid As Integer
                    If Integer.TryParse(Path.GetFileName(sDir), iPid) Then
                        lst.Add(New ManagementObject(New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
                            {"ProcessId", CUInt(iPid)}}))
                    End If
                Next
            Else
                Throw New ArgumentException("Class not known here: " & sClassName)
            End If
            Return lst
        End Function
    End Class

    Public Class ManagementObjectCollection
        Inherits Collections.ObjectModel.Collection(Of ManagementObject)
    End Class

    Public Class ManagementObject
        Private ReadOnly m_dictProperties As Dictionary(Of String, Object)

        Friend Sub New(ByVal dictProperties As Dictionary(Of String, Object))
            m_dictProperties = dictProperties
        End Sub

        Default Public ReadOnly Property Item(ByVal sPropertyName As String) As Object
            Get
                Return m_dictProperties(sPropertyName)
            End Get
        End Property

        ''' <summary>
        ''' GetOwner of a Win32_Process: args(0) the user's login name, args(1) the domain; returns 0,
        ''' or 2 (access denied) when the process or its user can't be read.
        ''' </summary>
        Public Function InvokeMethod(ByVal sMethodName As String, ByVal args As Object()) As Object
            If Not sMethodName.Equals("GetOwner", StringComparison.OrdinalIgnoreCase) OrElse Not m_dictProperties.ContainsKey("ProcessId") Then
                Throw New ArgumentException("Method not known here: " & sMethodName)
            End If
            Try
                Dim sUid As String = Nothing
                For Each sLine As String In File.ReadAllLines("/proc/" & CStr(Me("ProcessId")) & "/status")
                    If sLine.StartsWith("Uid:") Then sUid = sLine.Substring(4).Trim().Split(ControlChars.Tab, " "c)(0)
                Next
                For Each sLine As String In File.ReadAllLines("/etc/passwd")
                    Dim asFields As String() = sLine.Split(":"c)
                    If asFields.Length > 2 AndAlso asFields(2) = sUid Then
                        args(0) = asFields(0)
                        args(1) = Environment.MachineName
                        Return 0UI
                    End If
                Next
            Catch oEx As IOException
            Catch oEx As UnauthorizedAccessException
            End Try
            Return 2UI
        End Function
    End Class

End Namespace
