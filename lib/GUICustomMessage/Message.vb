Imports System.Collections

Namespace GUICustomMessage

    ''' <summary>What a custom message asks of the student program.</summary>
    Public Enum MessageType
        ''' <summary>A test activity's state, in Data.</summary>
        Test
        ''' <summary>Student settings to apply, in Data.</summary>
        StudentSetting
        RemoveTemporaryFiles
        ''' <summary>The student copies its log files to the share named in Data.</summary>
        LogFilesCollect
    End Enum

    ''' <summary>
    ''' A message to a student program with its data as named values. It is sent as a state-manager
    ''' object between programs, so it is serializable.
    ''' </summary>
    <Serializable()> Public Class Message
        Public Type As MessageType
        Public Data As Hashtable
    End Class

End Namespace
