' Stand-in for the Windows window and shell calls (user32 SendMessage, PostMessage, the foreground
' window and taskbar flashing; shell32 file icons and DestroyIcon) that Tutor400 calls without a
' declaration of its own. Mono has no user32 or shell32: no window message crosses to another
' process and no taskbar button flashes here.
Imports System.Drawing
Imports System.Windows.Forms

Public Module Win32Api

    ''' <summary>Delivers no message (no other program's window can be reached); returns 0.</summary>
    Public Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As Integer
        Return 0
    End Function

    ''' <summary>Queues no message; returns 0, the value of a message that was not posted.</summary>
    Public Function PostMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As Integer
        Return 0
    End Function

    ''' <summary>True when the program's active form is the window hWnd.</summary>
    Public Function IsForegroundWindow(ByVal hWnd As IntPtr) As Boolean
        Dim oActive As Form = Form.ActiveForm
        Return oActive IsNot Nothing AndAlso oActive.Handle = hWnd
    End Function

    ''' <summary>There is no taskbar button to flash: does nothing.</summary>
    Public Sub FlashTaskbar(ByVal hWnd As IntPtr, ByVal iCount As Integer, ByVal iInterval As Integer)
    End Sub

    ''' <summary>
    ''' The icon associated with an existing file, or Nothing. No native handle is made, so hIcon
    ''' is IntPtr.Zero.
    ''' </summary>
    Public Function GetIconByFilename(ByVal sFileName As String, ByVal iIndex As Integer, ByRef hIcon As IntPtr) As Icon
        hIcon = IntPtr.Zero
        If Not IO.File.Exists(sFileName) Then Return Nothing
        Return Icon.ExtractAssociatedIcon(sFileName)
    End Function

    ''' <summary>No native icon handles are made here, so there is nothing to free.</summary>
    Public Function DestroyIcon(ByVal hIcon As IntPtr) As Boolean
        Return True
    End Function

End Module
