Option Explicit On 

Imports Logger
Public Class clsAppLogWrapper
    Implements IDisposable

    ' wrapper class intended to unify the logging/tracing
    ' of the Tutor400 - Main- and sub-systems as well as the appserverhost
    ' to a single file (sFilename) in all cases containing the importortant traces
    ' that Tutor400 has emitted throughout its runtime
    ' may also be used to write level-specific information (debug, information, ...)
    ' with the implementation of the Log/Tracelogging-Roadmap also to be used as
    ' dedicated tracing class to be regarded for all but errors and exceptions 
    ' as text does not guarantee to appear for reasons unknown to - by far suprecily
    ' hung Tutor400.exe - Main- and sub-systems
    ' impotrantly the class is declared to be disposable to explicitely free the object
    ' as reference

    Private disposedValue As Boolean = False        ' To detect redundant calls

    Private m_bTraceOutPut As Boolean
    Private m_sLogfileBody As String = "Undefined"

    ''' <summary>
    ''' This name is the logger source for every entry, part of the log file name and the trace
    ''' prefix.
    ''' </summary>
    Public Sub New(sLogname As String)
        m_sLogfileBody = sLogname
    End Sub

    Public Property TraceOutput As Boolean
        Get
            Return m_bTraceOutPut
        End Get
        Set(value As Boolean)
            m_bTraceOutPut = value
        End Set
    End Property

    Public ReadOnly Property FileName As String
        Get
            ' Rebuilt on every read from user name, session id and log name, so callers always get
            ' the name GetDayLogFileName gives now.
            Return IO.Path.Combine(GetSystemLogFileFolder, GetDayLogFileName(Environment.UserName, Process.GetCurrentProcess.SessionId, m_sLogfileBody))
        End Get
    End Property

    Public ReadOnly Property FilePath As String
        Get
            Return GetLogFileFolder()
        End Get
    End Property

    Public Sub WriteLine()
        ' Level 3 is passed as a number and is logged only if it matches a level handled below.
        WriteLine(3, "")
    End Sub

    Public Sub WriteLine(sLogEntry As String)
        WriteLine(3, sLogEntry)
    End Sub

    <CLSCompliant(False)>
    Public Sub WriteLine(lEntryType As MessageLevel, sLogEntry As String)
        ' Nothing becomes an empty string, so the logger and the trace text always get a string.
        If sLogEntry Is Nothing Then
            sLogEntry = ""
        End If
        ' Levels not listed write nothing to the log but still reach the trace below.
        Select Case lEntryType
            Case MessageLevel.errors
                LoggerClient.Log.LogError(m_sLogfileBody, sLogEntry)
            ' Debug entries are logged at information level.
            Case MessageLevel.information, MessageLevel.debug
                LoggerClient.Log.LogInformation(m_sLogfileBody, sLogEntry)
            Case MessageLevel.warning
                LoggerClient.Log.LogWarning(m_sLogfileBody, sLogEntry)
        End Select
        If APPMODEL.ExtremeLogging Then System.Diagnostics.Trace.WriteLine(m_sLogfileBody & ": " & sLogEntry)
    End Sub

    Public Sub OpenCurrentLogfile()
        Try
            ' The shell opens the file with its associated program; a missing file or no
            ' association raises Win32Exception.
            Process.Start(FileName)
        Catch ex As System.ComponentModel.Win32Exception
            APPMODEL.OwnExceptionHandling = True
            LogException(ex)

            MessageBox.Show(LOCAL.Text("APP_DLG_LOGFILE_EXCEPTION", "Log file could not be opened.") & vbNewLine & ex.Message & "." & vbNewLine & vbNewLine & FileName, _
                            BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
        End Try
    End Sub

#Region "IDisposable Support"
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
