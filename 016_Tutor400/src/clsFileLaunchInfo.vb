''' <summary>
''' A file sent or launched to students: where it lies, into which share it is copied, how it
''' opens there and what happens once it is copied.
''' </summary>
Public Class clsFileLaunchInfo

    Public Property FileWinFullName As String = ""
    ''' <summary>The share of the students' workstations that the file is copied into.</summary>
    Public Property ShareName As String = clsSTMController.SHARE_SESSION_FILES
    Public Property FileInUNCPath As Boolean
    Public Property DocState As String = CMCCommon.CMCCommonDefs.RROBJ_DOCSTATE_NAME_OPENED
    Public Property WinState As String = CMCCommon.CMCCommonDefs.RROBJ_WNDSTATE_NAME_RESTORED
    Public Property PlayerFile As Boolean
    Public Property PlayerFilePostCommand As NCommon.TEventCallback
    Public Property Args As String = ""
    Public Property LaunchFileWhenCopied As Boolean
    Public Property InitiationView As BrandPridelio.TutorCommon.FileLaunchInitiateView
    ''' <summary>The form that owns the wait message while the file is copied.</summary>
    Public Property OwnerForm As Form
    ''' <summary>The running copy of the file, so it can be aborted.</summary>
    Public Property TransferObject As CMC.FileUtility.IFileTransfer

    Public ReadOnly Property FileName As String
        Get
            Return IO.Path.GetFileName(FileWinFullName)
        End Get
    End Property

    ''' <summary>The file as the students reach it: in its share, with the share prefix.</summary>
    Public ReadOnly Property FileShareNameWithPrefix As String
        Get
            Return STM.Names.File._SharePrefix & ShareName & IO.Path.DirectorySeparatorChar & FileName
        End Get
    End Property

End Class
