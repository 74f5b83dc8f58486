' Stand-in for the state manager's STM.Names: the paths of the states that the classroom programs
' exchange. A path joins its parts with _Separator; Wildcards._Any matches any one part in a hook.
Namespace STM

    Public NotInheritable Class Names

        Public Const _Separator As String = "/"

        ''' <summary>Joins the parts into one state path.</summary>
        Public Shared Function Concat(ByVal ParamArray parts As String()) As String
            Return String.Join(_Separator, parts)
        End Function

        Public NotInheritable Class Wildcards
            Public Const _Any As String = "*"
        End Class

        Public NotInheritable Class Audio
            Public Const _Path As String = "Audio"
        End Class

        Public NotInheritable Class Whiteboard
            Public Const _Path As String = "Whiteboard"
        End Class

        Public NotInheritable Class Streamer
            Public Const _Path As String = "Streamer"
        End Class

        Public NotInheritable Class ExternalApp
            Public Const _Path As String = "ExternalApp"
        End Class

        Public NotInheritable Class License
            Public Const _Error As String = "License/Error"
        End Class

        Public NotInheritable Class Events
            Public Const _Path As String = "Events"
            Public Const _OnDelete As String = "OnDelete"
            Public Const _Classroom As String = "Classroom"
        End Class

        Public NotInheritable Class File
            ''' <summary>Put before a share name, it names a file in that share of the target.</summary>
            Public Const _SharePrefix As String = "$SHARE$"
        End Class

        Public NotInheritable Class Browser
            Public NotInheritable Class Master
                Public Const _Path As String = "Browser/Master"
            End Class
        End Class

        Public NotInheritable Class Screen
            Public NotInheritable Class Receive
                Public Const _Path As String = "Screen/Receive"
            End Class
            Public NotInheritable Class Transfer
                Public Const _Path As String = "Screen/Transfer"
            End Class
            Public NotInheritable Class Thumbnail
                Public NotInheritable Class Send
                    Public Const _Path As String = "Screen/Thumbnail/Send"
                End Class
            End Class
        End Class

        Public NotInheritable Class Workstation
            Public Const _Path As String = "Workstation"
            Public NotInheritable Class Programs
                Public Const _Path As String = "Workstation/Programs"
            End Class
            Public NotInheritable Class Documents
                Public Const _Path As String = "Workstation/Documents"
            End Class
            Public NotInheritable Class Handouts
                Public Const _Path As String = "Workstation/Handouts"
            End Class
            Public NotInheritable Class LockScreen
                Public Const _Path As String = "Workstation/Lock/Screen"
            End Class
            Public NotInheritable Class LockKeyboard
                Public Const _Path As String = "Workstation/Lock/Keyboard"
            End Class
            Public NotInheritable Class LockMouse
                Public Const _Path As String = "Workstation/Lock/Mouse"
            End Class
            Public NotInheritable Class LockVoiceInsert
                Public Const _Path As String = "Workstation/Lock/VoiceInsert"
            End Class
            Public NotInheritable Class LockDevice
                Public Const _Path As String = "Workstation/Lock/Device"
            End Class
            Public NotInheritable Class ServiceControl
                Public Const _Path As String = "Workstation/ServiceControl"
            End Class
            Public NotInheritable Class Net
                Public Const _Path As String = "Workstation/Net"
            End Class
        End Class

        ''' <summary>What the state manager itself publishes on each connected user.</summary>
        Public NotInheritable Class STM
            Public Const _Postfix As String = "STM/Postfix"
            Public Const _PhoneSystem As String = "STM/PhoneSystem"
            Public NotInheritable Class Version
                Public NotInheritable Class Major
                    Public Const _Path As String = "STM/Version/Major"
                End Class
                Public NotInheritable Class Minor
                    Public Const _Path As String = "STM/Version/Minor"
                End Class
                Public NotInheritable Class Build
                    Public Const _Path As String = "STM/Version/Build"
                End Class
                Public NotInheritable Class dotNetFramework
                    Public Const _Path As String = "STM/Version/dotNetFramework"
                End Class
            End Class
        End Class

    End Class

End Namespace
