' Provides UI and configuration helpers. A combo box paints its own rows in alternating colors. A
' scanner lists the tutor configuration files and class files of a folder as a SortedList keyed by
' file name. Plain holders for content and culture entries return, from ToString, the text that
' list controls display. Both scanner properties clear and refill one shared list, so a list
' returned by an earlier call changes on the next call.
Option Strict Off
Option Explicit On

Imports System.Configuration
Imports Pridelio.Commands
Imports Microsoft.Win32



Imports TTSSettings
Imports CMCCOMMON
Imports System
Imports System.IO
Imports System.Collections
Imports File
Imports NPLAYERAPI
Imports PollQuery
Imports CommandButtons
Imports NCOMMON
Imports System.Management
Imports CpuTime
Imports Pridelio.GUICustomMsg


Partial Public Class clsClassroomControlsView
    Inherits clsMenuServer

End Class

''' <summary>
''' Summary description for comboBoxEx.
''' </summary>
Public Class ComboBoxEx
    Inherits System.Windows.Forms.ComboBox

    Public Sub New()
        MyBase.New()
        ' OwnerDrawFixed makes the control call OnDrawItem for each row, and every row has the
        ' same ItemHeight of 25 pixels.
        Me.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ItemHeight = 25
    End Sub

    ' OnDrawItem
    '
    ' Draw alternating row background colors
    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        ' Row parity picks the fill color: indexes 0 and 2 get the brand color and index 3 gets
        ' white. An index of -1 gives -1 Mod 2 = -1 in VB, so that area is filled white before the
        ' index check below exits.
        Dim i As Integer = e.Index
        Dim c As Color

        ' Even rows use the brand background color
        If (i Mod 2) = 0 Then
            c = BRAND.CurrentBrand.BackGroundColor
        Else
            c = Color.White
        End If

        ' If selected draw selected Style.
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Or (e.State And DrawItemState.Focus) = DrawItemState.Focus Or (e.State And DrawItemState.HotLight) = DrawItemState.HotLight Then
            ' Selected, focused or hot rows take the system highlight background instead of the
            ' parity color.
            e.DrawBackground()
            e.DrawFocusRectangle()
        Else
            ' Text is just painted with the existing parameters.
            Using bgBrush As New SolidBrush(c)
                e.Graphics.FillRectangle(bgBrush, e.Bounds)
            End Using
        End If

        ' Don't do anything if the index is invalid.
        If i < 0 Or i >= Me.Items.Count Then Exit Sub

        ' Get the text
        Dim oItem As Object = Me.Items.Item(i)
        If oItem Is Nothing Then Exit Sub

        Dim strText As String = oItem.ToString
        ' e.ForeColor already reflects the item state, so text on a highlighted row gets the
        ' matching highlight text color.
        Dim objBrush As System.Drawing.Brush = New SolidBrush(e.ForeColor)

        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

        ' Draw the text.
        e.Graphics.DrawString(strText, e.Font, objBrush, e.Bounds.Left + 2, e.Bounds.Top + 6)
        objBrush.Dispose()
    End Sub
End Class

Public Class clsConfFiles
    ''' <summary>
    ''' This one instance is shared by ConfFiles and ClassFiles, and both return it directly rather
    ''' than a copy.
    ''' </summary>
    Private m_FoundFiles As New SortedList

    Friend ReadOnly Property ConfFiles() As SortedList
        Get
            Dim fi As System.IO.FileInfo
            Dim DirList() As System.IO.FileInfo
            Dim di As System.IO.DirectoryInfo

            ' Clearing first keeps only the current scan's results, including when the folder is
            ' missing.
            m_FoundFiles.Clear()

            If Directory.Exists(APPMODEL.TutorConfPath) = True Then
                Try
                    di = New System.IO.DirectoryInfo(APPMODEL.TutorConfPath)
                    ' GetFiles filters by the pattern, so only files ending in the tutor extension
                    ' are returned.
                    DirList = di.GetFiles("*." & BRAND.EXTENSION_TUTORFILE)

                    APPLOG.WriteLine("Looping through Tutor configuration files from folder: " & di.FullName)

                    For Each fi In DirList
                        APPLOG.WriteLine("  Tutor file found:          " & fi.Name)
                        ' The SortedList orders entries by file name, and Add throws if a key is
                        ' already present.
                        m_FoundFiles.Add(fi.Name, fi)
                    Next
                Catch pSec As System.Security.SecurityException
                    ' Only security exceptions are handled here, and files added before the
                    ' failure stay in the list. Other exceptions, such as IO errors, reach the
                    ' caller.
                    APPMODEL.OwnExceptionHandling = True
                    LogException(pSec)
                End Try
            Else
                APPLOG.WriteLine("Tutor configuration directory does not exist. " & APPMODEL.TutorConfPath)
            End If

            Return m_FoundFiles
        End Get
    End Property

    ''' <summary>
    ''' The argument is used as a folder path, not a file name. An empty string returns the cleared,
    ''' empty list without touching the disk.
    ''' </summary>
    Friend ReadOnly Property ClassFiles(ByVal sFileName As String) As SortedList
        Get
            Dim fi As System.IO.FileInfo
            Dim DirList() As System.IO.FileInfo
            Dim di As System.IO.DirectoryInfo

            m_FoundFiles.Clear()

            If sFileName.Length = 0 Then
                Return m_FoundFiles
            End If

            di = New System.IO.DirectoryInfo(sFileName)
            If di.Exists = True Then
                Try
                    ' The extension is matched in any letter case, as file names are on Linux.
                    DirList = Array.FindAll(di.GetFiles(), Function(f) f.Extension.Equals("." & BRAND.EXTENSION_CLASSFILE, StringComparison.OrdinalIgnoreCase))

                    APPLOG.WriteLine("Looping through class files  " & di.FullName)

                    For Each fi In DirList
                        APPLOG.WriteLine("  Class file found           " & fi.Name)
                        m_FoundFiles.Add(fi.Name, fi)
                    Next
                Catch pSec As System.Security.SecurityException
                    APPMODEL.OwnExceptionHandling = True
                    LogException(pSec)
                End Try
            Else
                ' A missing class folder is logged at warning level, unlike the missing
                ' configuration folder above.
                APPLOG.WriteLine(Logger.MessageLevel.Warning, "Tutor class directory does not exist. " & sFileName)
            End If

            Return m_FoundFiles
        End Get
    End Property
End Class

''' <summary>
''' Holds one content entry. ToString returns Label, so list controls show the label.
''' </summary>
Public Class clsContent
    Private m_sDescription As String = ""
    Private m_sLabel As String = ""
    Private m_iType As Integer
    Private m_sContentURL As String = ""

    Public Overrides Function ToString() As String
        Return Label
    End Function


    Public Property Description() As String
        Get
            Return m_sDescription
        End Get
        Set(ByVal value As String)
            m_sDescription = value
        End Set
    End Property
    Public Property Label() As String
        Get
            Return m_sLabel
        End Get
        Set(ByVal value As String)
            m_sLabel = value
        End Set
    End Property
    Public Property Type() As Integer
        Get
            Return m_iType
        End Get
        Set(ByVal value As Integer)

            m_iType = value
        End Set
    End Property
    Public Property ContentURL() As String
        Get
            Return m_sContentURL
        End Get
        Set(ByVal value As String)
            m_sContentURL = value
        End Set
    End Property


End Class


''' <summary>
''' Holds one culture entry. ToString returns ListName, so controls that list these objects show
''' that text.
''' </summary>
Public Class clsCultureInfo
    Friend CultureID As String
    Friend SpecificCulture As String
    Friend LangName As String
    Friend LangNameInEnglish As String
    Friend ListName As String


    'Overrides ToString to give back ListName 
    Public Overrides Function ToString() As String
        Return ListName
    End Function

End Class
