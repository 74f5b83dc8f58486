' The project's own strings (My.Resources): the command-line switches and the log texts in Resources.resx.
Namespace My.Resources

    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property CommandLineOptionsStr() As String
            Get
                Return ResourceManager.GetString("CommandLineOptionsStr")
            End Get
        End Property

        Friend ReadOnly Property CommandLineProcessToStartNameStr() As String
            Get
                Return ResourceManager.GetString("CommandLineProcessToStartNameStr")
            End Get
        End Property

        Friend ReadOnly Property CommandLineProcessToStartTmrStr() As String
            Get
                Return ResourceManager.GetString("CommandLineProcessToStartTmrStr")
            End Get
        End Property

        Friend ReadOnly Property CommandLineProcessToStartPauseStr() As String
            Get
                Return ResourceManager.GetString("CommandLineProcessToStartPauseStr")
            End Get
        End Property

        Friend ReadOnly Property CommandLineMessageStr() As String
            Get
                Return ResourceManager.GetString("CommandLineMessageStr")
            End Get
        End Property

        Friend ReadOnly Property CommandLineMessageTmrstr() As String
            Get
                Return ResourceManager.GetString("CommandLineMessageTmrstr")
            End Get
        End Property

        Friend ReadOnly Property CommandLineMessagePauseStr() As String
            Get
                Return ResourceManager.GetString("CommandLineMessagePauseStr")
            End Get
        End Property

        Friend ReadOnly Property CommandLineExecutableStr() As String
            Get
                Return ResourceManager.GetString("CommandLineExecutableStr")
            End Get
        End Property

        Friend ReadOnly Property CommandLineProcessToStartPriorityStr() As String
            Get
                Return ResourceManager.GetString("CommandLineProcessToStartPriorityStr")
            End Get
        End Property

        Friend ReadOnly Property CommandLineHideStr() As String
            Get
                Return ResourceManager.GetString("CommandLineHideStr")
            End Get
        End Property

        Friend ReadOnly Property Disabled() As String
            Get
                Return ResourceManager.GetString("Disabled")
            End Get
        End Property

        Friend ReadOnly Property BooleanFalse() As String
            Get
                Return ResourceManager.GetString("BooleanFalse")
            End Get
        End Property

        Friend ReadOnly Property CommandLineEmpty() As String
            Get
                Return ResourceManager.GetString("CommandLineEmpty")
            End Get
        End Property

        Friend ReadOnly Property LogCommandLineOptionsEmpty() As String
            Get
                Return ResourceManager.GetString("LogCommandLineOptionsEmpty")
            End Get
        End Property

        Friend ReadOnly Property URLLogPrefix() As String
            Get
                Return ResourceManager.GetString("URLLogPrefix")
            End Get
        End Property

        Friend ReadOnly Property ExecutableLogSuffix() As String
            Get
                Return ResourceManager.GetString("ExecutableLogSuffix")
            End Get
        End Property

        Friend ReadOnly Property phaseZeroStartExecutableLogPrefix() As String
            Get
                Return ResourceManager.GetString("phaseZeroStartExecutableLogPrefix")
            End Get
        End Property

        Friend ReadOnly Property phaseZeroDefaultTargetsQualifier() As String
            Get
                Return ResourceManager.GetString("phaseZeroDefaultTargetsQualifier")
            End Get
        End Property

        Friend ReadOnly Property phaseZeroURLStartCobwebbedLogperfix() As String
            Get
                Return ResourceManager.GetString("phaseZeroURLStartCobwebbedLogperfix")
            End Get
        End Property

        Friend ReadOnly Property StartExecutableFailed() As String
            Get
                Return ResourceManager.GetString("StartExecutableFailed")
            End Get
        End Property

        Friend ReadOnly Property SystemError() As String
            Get
                Return ResourceManager.GetString("SystemError")
            End Get
        End Property

        Friend ReadOnly Property Message() As String
            Get
                Return ResourceManager.GetString("Message")
            End Get
        End Property

        Friend ReadOnly Property ReapSvrActiveInstanceTerminating() As String
            Get
                Return ResourceManager.GetString("ReapSvrActiveInstanceTerminating")
            End Get
        End Property

        Friend ReadOnly Property ReapSvrHostTerminateRangeExceeded1Pre() As String
            Get
                Return ResourceManager.GetString("ReapSvrHostTerminateRangeExceeded1Pre")
            End Get
        End Property

        Friend ReadOnly Property ReapSvrHostTerminateRangeExceeded1Suffix() As String
            Get
                Return ResourceManager.GetString("ReapSvrHostTerminateRangeExceeded1Suffix")
            End Get
        End Property

        Friend ReadOnly Property ReapSvrActivateHostTerminateSlot() As String
            Get
                Return ResourceManager.GetString("ReapSvrActivateHostTerminateSlot")
            End Get
        End Property

        Friend ReadOnly Property ExitingState() As String
            Get
                Return ResourceManager.GetString("ExitingState")
            End Get
        End Property

        Friend ReadOnly Property ConversionInputEmpty() As String
            Get
                Return ResourceManager.GetString("ConversionInputEmpty")
            End Get
        End Property

        Friend ReadOnly Property ConversionErrorDetail() As String
            Get
                Return ResourceManager.GetString("ConversionErrorDetail")
            End Get
        End Property

    End Module

End Namespace
