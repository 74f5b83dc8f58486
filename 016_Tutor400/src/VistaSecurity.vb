''' <summary>
''' Windows elevation helpers: one puts the UAC shield on a button through a window message, one
''' checks whether the current identity is in the built-in Administrators role, and three overloads
''' start a process through the shell. The shorter overloads pass empty arguments and working
''' directory to the full one, which asks for elevation only when the admin check fails.
''' </summary>
Public Class VistaSecurity
    ''' <summary>
    ''' Adds a security shield from Windows to a button control
    ''' </summary>
    Public Sub AddShieldToButton(ByVal btn As Button)
        Const BCM_SETSHIELD As Integer = &H160C

        ' The shield only appears on buttons drawn with the System flat style.
        btn.FlatStyle = FlatStyle.System
        ' A nonzero last argument turns the shield on.
        SendMessage(btn.Handle, BCM_SETSHIELD, 0, &H7FFFFFFF)
    End Sub

    ''' <summary>
    ''' Returns TRUE if the current user has elevated permissions 
    ''' </summary>
    Public Function IsAdmin() As Boolean
        Dim id As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent
        Dim p As System.Security.Principal.WindowsPrincipal = New System.Security.Principal.WindowsPrincipal(id)

        Return p.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
    End Function

    Public Function StartProcessAsAdministrator(ByVal sFileFullname As String) As System.Diagnostics.Process
        Return StartProcessAsAdministrator(sFileFullname, "", "")
    End Function

    Public Function StartProcessAsAdministrator(ByVal sFileFullname As String, ByVal sArgs As String) As System.Diagnostics.Process
        Return StartProcessAsAdministrator(sFileFullname, sArgs, "")
    End Function

    Public Function StartProcessAsAdministrator(ByVal sFileFullname As String, ByVal sArgs As String, ByVal sWorkingDir As String) As System.Diagnostics.Process
        Dim p As Process
        Dim psi As ProcessStartInfo = New ProcessStartInfo()

        ' An empty working directory falls back to the current directory.
        If sWorkingDir.Equals("") Then sWorkingDir = Environment.CurrentDirectory

        With psi
            ' The runas verb only works through shell execution.
            .UseShellExecute = True
            .WorkingDirectory = sWorkingDir
            .FileName = sFileFullname
            .Arguments = sArgs

            If Not IsAdmin() Then .Verb = "runas"
        End With

        Try
            p = Process.Start(psi)
        Catch win32ex As System.ComponentModel.Win32Exception
            APPLOG.WriteLine("Tutor: VistaSecurity/StartProcessAsAdministrator exception: " & win32ex.Message)
            p = Nothing
        End Try

        Return p
    End Function
End Class
