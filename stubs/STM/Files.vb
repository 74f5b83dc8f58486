' Stand-in for the state manager's file operations: sending a file to the workstations of a
' classroom, session or user, and sharing folders. A sent file is recorded as a state on its target
' (below File, in the share it went to) and its progress is reported as a real transfer's would be.
Imports STM.Enums
Imports STM.Events
Imports STM.Objects
Imports CMC.FileUtility

Namespace STM

    Public Class FileOperations
        Inherits Operations

        Friend Const FILES As String = "File"
        Friend Const SHARES As String = "Shares"

        Friend Sub New(ByVal a_pSTM As StateManager)
            MyBase.New(a_pSTM)
        End Sub

        Public ReadOnly Property Events As IFileEvents
            Get
                Return Ev
            End Get
        End Property

        ''' <summary>
        ''' Sends a file into the share a_strShareName of the target's workstations. The transfer is
        ''' announced by eventFileStartSend, then its progress and end by the transfer's own events:
        ''' an error when the file is missing or no student receives it.
        ''' </summary>
        Public Function Send(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem, ByVal a_strFile As String, ByVal a_strShareName As String, ByVal a_iFlags As Integer, ByVal a_pProperties As PropertyBag) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim target As Item = TryCast(a_pTarget, Item)
            If room Is Nothing OrElse target Is Nothing OrElse String.IsNullOrEmpty(a_strFile) Then Return False
            Dim transfer As New FileTransfer(a_strFile, Manager.OwnUser, target)
            Dim receivers As List(Of User) = Manager.Students(target)
            Ev.Post(Sub() Ev.RaiseFileStartSend(New FileStartEventArgs(TryCast(target, ISession), New TransferUpdatedEventArgs(transfer))))
            Ev.Post(Sub()
                        If transfer.Run(receivers.Count) Then
                            Manager.Record(room, target, Names.Concat(FILES, a_strShareName), IO.Path.GetFileName(a_strFile), a_strFile, Nothing, StateOperation.Create)
                        End If
                    End Sub)
            Return True
        End Function

        ''' <summary>Shares a folder of the target as a_strShareName: recorded below File/Shares.</summary>
        Public Function Share(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem, ByVal a_strPath As String, ByVal a_strShareName As String, ByVal a_iAccess As Integer) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim target As Item = TryCast(a_pTarget, Item)
            If room Is Nothing OrElse target Is Nothing OrElse String.IsNullOrEmpty(a_strShareName) Then Return False
            Manager.Record(room, target, Names.Concat(FILES, SHARES), a_strShareName, a_strPath, Nothing, StateOperation.Create)
            Ev.Post(Sub() Ev.RaiseFolderShare())
            Return True
        End Function

        Public Function RemoveShare(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem, ByVal a_strShareName As String) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim target As Item = TryCast(a_pTarget, Item)
            If room Is Nothing OrElse target Is Nothing Then Return False
            Return Manager.Unrecord(room, target, Names.Concat(FILES, SHARES), a_strShareName, StateOperation.Delete)
        End Function

    End Class

    ''' <summary>One file on its way to the workstations.</summary>
    Friend Class FileTransfer
        Implements IFileTransfer, IFileTransferEvents

        Private ReadOnly m_strFile As String
        Private ReadOnly m_pSender As IUser
        Private ReadOnly m_pDestination As IItem
        Private m_lLength As Long
        Private m_lProcessed As Long
        Private m_Status As FileTransferStatus = FileTransferStatus.Sending
        Private m_Error As FileTransferError = FileTransferError.NoError

        Public Event eventTransferUpdated(ByVal a_Args As TransferUpdatedEventArgs) Implements IFileTransferEvents.eventTransferUpdated
        Public Event eventTransferEnded(ByVal a_Args As TransferEndedEventArgs) Implements IFileTransferEvents.eventTransferEnded

        Friend Sub New(ByVal a_strFile As String, ByVal a_pSender As IUser, ByVal a_pDestination As IItem)
            m_strFile = a_strFile
            m_pSender = a_pSender
            m_pDestination = a_pDestination
        End Sub

        ''' <summary>Copies the file to a_iReceivers workstations, reporting as it goes; True when it got there.</summary>
        Friend Function Run(ByVal a_iReceivers As Integer) As Boolean
            If m_Status <> FileTransferStatus.Sending Then Return False
            Dim info As New IO.FileInfo(m_strFile)
            If Not info.Exists Then
                m_Status = FileTransferStatus.Error
                m_Error = FileTransferError.FileNotFound
            ElseIf a_iReceivers = 0 Then
                m_Status = FileTransferStatus.Error
                m_Error = FileTransferError.NoReceivers
            Else
                m_lLength = info.Length
                RaiseEvent eventTransferUpdated(New TransferUpdatedEventArgs(Me))
                If m_Status <> FileTransferStatus.Sending Then Return False
                m_lProcessed = m_lLength
                m_Status = FileTransferStatus.Completed
            End If
            RaiseEvent eventTransferUpdated(New TransferUpdatedEventArgs(Me))
            RaiseEvent eventTransferEnded(New TransferEndedEventArgs(Me))
            Return m_Status = FileTransferStatus.Completed
        End Function

        Public ReadOnly Property Filename As String Implements IFileTransfer.Filename
            Get
                Return m_strFile
            End Get
        End Property

        Public ReadOnly Property FullFilename As String Implements IFileTransfer.FullFilename
            Get
                Return IO.Path.GetFullPath(m_strFile)
            End Get
        End Property

        Public ReadOnly Property Length As Long Implements IFileTransfer.Length
            Get
                Return m_lLength
            End Get
        End Property

        Public ReadOnly Property ProcessedBytes As Long Implements IFileTransfer.ProcessedBytes
            Get
                Return m_lProcessed
            End Get
        End Property

        Public ReadOnly Property Sender As IUser Implements IFileTransfer.Sender
            Get
                Return m_pSender
            End Get
        End Property

        Public ReadOnly Property Destination As IItem Implements IFileTransfer.Destination
            Get
                Return m_pDestination
            End Get
        End Property

        Public ReadOnly Property Status As FileTransferStatus Implements IFileTransfer.Status
            Get
                Return m_Status
            End Get
        End Property

        Public ReadOnly Property [Error] As FileTransferError Implements IFileTransfer.Error
            Get
                Return m_Error
            End Get
        End Property

        Public Property MaxRate As Integer Implements IFileTransfer.MaxRate

        Public Sub [Continue]() Implements IFileTransfer.Continue
        End Sub

        ''' <summary>Cancels a transfer that has not ended; its end is reported at once.</summary>
        Public Sub Abort() Implements IFileTransfer.Abort
            If m_Status <> FileTransferStatus.Sending Then Return
            m_Status = FileTransferStatus.Canceled
            RaiseEvent eventTransferUpdated(New TransferUpdatedEventArgs(Me))
            RaiseEvent eventTransferEnded(New TransferEndedEventArgs(Me))
        End Sub

    End Class

End Namespace
