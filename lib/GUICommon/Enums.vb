Namespace GUICommon.Enums

    ''' <summary>The modules of the DSLL lab licence, numbered from 0.</summary>
    Public Enum ModuleTypesDSLL
        LL
        GLM
        PUR
        VM
        IW
        EM
        VideoLiveModule
        BlackboardLMSModule
        VotingModule
    End Enum

End Namespace
