' Stand-in for the state manager's file transfer library (namespace CMC.FileUtility): a transfer
' of one file to the workstations of a classroom, session or user, and its progress events.
Imports STM.Objects

Namespace CMC.FileUtility

    Public Enum FileTransferStatus
        Sending
        Completed
        Canceled
        [Error]
    End Enum

    Public Enum FileTransferError
        NoError
        FileNotFound
        NoReceivers
    End Enum

    Public Interface IFileTransfer
        ReadOnly Property Filename As String
        ReadOnly Property FullFilename As String
        ReadOnly Property Length As Long
        ReadOnly Property ProcessedBytes As Long
        ReadOnly Property Sender As IUser
        ReadOnly Property Destination As IItem
        ReadOnly Property Status As FileTransferStatus
        ReadOnly Property [Error] As FileTransferError
        ''' <summary>Bytes a second; 0 is no limit.</summary>
        Property MaxRate As Integer
        ''' <summary>Lets a received transfer go on once its handlers are attached.</summary>
        Sub [Continue]()
        Sub Abort()
    End Interface

    Public Interface IFileTransferEvents
        Event eventTransferUpdated(ByVal a_Args As TransferUpdatedEventArgs)
        Event eventTransferEnded(ByVal a_Args As TransferEndedEventArgs)
    End Interface

    Public Class TransferUpdatedEventArgs
        Inherits EventArgs
        Public Sub New(ByVal a_pTransfer As IFileTransfer)
            Transfer = a_pTransfer
        End Sub
        Public ReadOnly Property Transfer As IFileTransfer
    End Class

    Public Class TransferEndedEventArgs
        Inherits EventArgs
        Public Sub New(ByVal a_pTransfer As IFileTransfer)
            Transfer = a_pTransfer
        End Sub
        Public ReadOnly Property Transfer As IFileTransfer
    End Class

End Namespace
