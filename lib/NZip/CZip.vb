Imports System.IO
Imports System.Threading
Imports ICSharpCode.SharpZipLib.Zip
Imports NCommon

Namespace NZip

    ''' <summary>Called once a zip is written or has failed; filename is the zip file.</summary>
    Public Delegate Sub ZipCompleteCallback(ByVal err As TError, ByVal filename As String)

    ''' <summary>
    ''' Zips files and folders into one zip file on a worker thread. Entry names are the paths
    ''' relative to the base path; with an empty base path, a folder is stored under its own name
    ''' and a file under its file name. The callback runs on the thread that started the zip when it
    ''' has a synchronization context (a form's UI thread), else on the worker thread.
    ''' </summary>
    Public Class CZip

        Private ReadOnly m_sZipFile As String
        Private ReadOnly m_sBasePath As String
        Private ReadOnly m_sSources As String()
        Private ReadOnly m_Callback As ZipCompleteCallback

        Public Sub New(ByVal sZipFile As String, ByVal sBasePath As String, ByVal sSources As String(), ByVal callback As ZipCompleteCallback)
            m_sZipFile = sZipFile
            m_sBasePath = sBasePath
            m_sSources = sSources
            m_Callback = callback
        End Sub

        Public Sub AsyncZip()
            Dim context As SynchronizationContext = SynchronizationContext.Current
            Dim worker As New Thread(Sub() Zip(context))
            worker.IsBackground = True
            worker.Start()
        End Sub

        Private Sub Zip(ByVal context As SynchronizationContext)
            Dim err As TError = TError.ENoError
            Try
                Using zipStream As New ZipOutputStream(File.Create(m_sZipFile))
                    For Each sSource As String In m_sSources
                        If Directory.Exists(sSource) Then
                            For Each sFile As String In Directory.GetFiles(sSource, "*", SearchOption.AllDirectories)
                                AddFile(zipStream, sFile, EntryName(sFile, sSource))
                            Next
                        Else
                            AddFile(zipStream, sSource, EntryName(sSource, sSource))
                        End If
                    Next
                End Using
            Catch ex As Exception
                err = TError.EFailed
            End Try

            If m_Callback Is Nothing Then Return
            If context Is Nothing Then
                m_Callback(err, m_sZipFile)
            Else
                context.Post(Sub(state) m_Callback(err, m_sZipFile), Nothing)
            End If
        End Sub

        Private Function EntryName(ByVal sFile As String, ByVal sSource As String) As String
            Dim sRoot As String = m_sBasePath
            If String.IsNullOrEmpty(sRoot) Then sRoot = Path.GetDirectoryName(Path.GetFullPath(sSource).TrimEnd(Path.DirectorySeparatorChar))
            Dim sFull As String = Path.GetFullPath(sFile)
            sRoot = Path.GetFullPath(sRoot).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            If sFull.StartsWith(sRoot, StringComparison.OrdinalIgnoreCase) Then sFull = sFull.Substring(sRoot.Length)
            Return ZipEntry.CleanName(sFull)
        End Function

        ''' <summary>Files still open for writing (a running log) are read as they are.</summary>
        Private Shared Sub AddFile(ByVal zipStream As ZipOutputStream, ByVal sFile As String, ByVal sEntryName As String)
            Using source As New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
                Dim entry As New ZipEntry(sEntryName)
                entry.DateTime = File.GetLastWriteTime(sFile)
                zipStream.PutNextEntry(entry)
                source.CopyTo(zipStream)
                zipStream.CloseEntry()
            End Using
        End Sub

    End Class

End Namespace
