' Stand-in for WPF's keyboard state (System.Windows.Input.Keyboard and Key in PresentationCore),
' which Mono lacks. The state is read from Windows Forms' modifier keys, which do not tell the
' left Ctrl key from the right one.
Imports System.Windows.Forms

Namespace System.Windows.Input

    Public Enum Key
        LeftCtrl
    End Enum

    Public NotInheritable Class Keyboard

        ''' <summary>True while a Ctrl key is held down.</summary>
        Public Shared Function IsKeyDown(ByVal eKey As Key) As Boolean
            Return (Control.ModifierKeys And Keys.Control) = Keys.Control
        End Function

    End Class

End Namespace
