' The messages that the tutor and the student programs send each other as state-manager objects.
' They travel between programs, so each is serializable and carries only what its sender sets.
Namespace GUIMessages

    ''' <summary>A request to the students, or a student's answer carrying a string.</summary>
    <Serializable()> Public Class Message

        Public Enum MessageTypes
            ''' <summary>The students are asked to type their name.</summary>
            AskName
            ''' <summary>The students are asked to give their seat position.</summary>
            AskPosition
            AskNameAndPos
            ''' <summary>The connected students are asked to send their existing names.</summary>
            ConnectedUsers
            ''' <summary>A student is asked for the name it holds.</summary>
            RequestUserName
            ''' <summary>A student's answer: its test ID.</summary>
            mtStudentID
            ''' <summary>A student's answer: its LDAP user name.</summary>
            mtStudentLDAPName
            ''' <summary>A student's recorder paused; the string is its lesson info.</summary>
            mtRecPause
        End Enum

        Public Type As MessageTypes
        Public MessageString As String

    End Class

    ''' <summary>A text message that a student writes to the tutor.</summary>
    <Serializable()> Public Class UserMessage
        Public Message As String
    End Class

    ''' <summary>A chat line, or the order to clear the chat window.</summary>
    <Serializable()> Public Class ChatMessage

        Public Enum ChatMessageType
            ChatMessageNone
            ClearContent
        End Enum

        Public Type As ChatMessageType
        Public Message As String
        Public SenderUniqueID As String
        Public SenderName As String

    End Class

    ''' <summary>The activity in which students answer with their test IDs.</summary>
    Public Enum ActivityType
        atTest = GUICommon.Enums.GUIActivityTypes.ActivityAPTest
    End Enum

End Namespace
