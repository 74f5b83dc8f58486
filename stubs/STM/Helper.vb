' Stand-in for the state manager's helper client (STM.Helper.Client), which starts programs on
' the workstations and watches the processes it started, and for the state manager's constants
' (STM.STMCOMMAND, STMConstants). There are no workstation processes here: nothing is watched.
Imports System.Diagnostics

Namespace STM.Helper

    Public NotInheritable Class Client

        ''' <summary>The processes being watched.</summary>
        Public Shared ReadOnly Watches As New List(Of Process)

        Public NotInheritable Class Settings
            ''' <summary>What the helper client authenticates with.</summary>
            Public Shared Property Password As String = ""
        End Class

    End Class

End Namespace

Namespace STM

    ''' <summary>The commands and states of a workstation's CD player.</summary>
    Public Enum STMCOMMAND
        CDS_STATE_PLAY = 1
        CDS_CD_PLAY_TRACK = 2
    End Enum

End Namespace

Public NotInheritable Class STMConstants

    ''' <summary>What an object sent through the state manager carries.</summary>
    Public Enum stcPayLoadType
        DATA_OBJECT
    End Enum

End Class
