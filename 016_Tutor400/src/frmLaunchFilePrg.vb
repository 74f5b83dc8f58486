' Lets the user launch a program on a target, keep a saved list of program shortcuts, and close
' programs already running on that target. The target is Model.FilePrgTarget: one user, the active
' session, or otherwise the whole classroom. Program names come from the text box, the Browse
' dialog, dropped .lnk files, or either list view. Text-box input goes through GetFileByText, and
' shortcut or list entries go through ParseArgumentsFromFilename; both feed SendLaunchCommand,
' which builds an STM property bag for MySTM.LaunchProgram. Both list views are filled by
' AddShortcut, which stores "file + ARG_PREFIX + args" in each item's Tag and shares one icon
' cache (ImageList1 plus m_slistIcons). During an in-form drag, m_sDragSource names the list view
' the drag started from, and the drop handlers branch on it. Model must be assigned before the
' form loads, because loading reads Model.FilePrgTarget.
Imports System.Threading.Thread
Imports IWshRuntimeLibrary
Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Program launch window; every STM call it makes is routed by the runtime type of
''' Model.FilePrgTarget.
''' </summary>
Public Class frmLaunchFilePrg

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Backing field for Model; Load, UpdateTarget and the launch and close paths all read
    ''' FilePrgTarget through it, so it must be set before the form is shown.
    ''' </summary>
    Private m_oModel As clsAppModel
    ''' <summary>
    ''' Icon cache keyed by image index as a string ("0", "1", ...), with the shortcut's display
    ''' name as the value, so each distinct display name gets one image in ImageList1.
    ''' </summary>
    Private m_slistIcons As New SortedList()
    ''' <summary>
    ''' List view an in-form item drag started from, or Nothing while no such drag is running
    ''' (external drops then see Nothing).
    ''' </summary>
    Private m_sDragSource As ListView
    ''' <summary>
    ''' Bounds of the clicked shortcut item, kept so tmrMenuDelay_Tick can place the context menu
    ''' over it.
    ''' </summary>
    Private m_iconRect As Rectangle
    ''' <summary>
    ''' Set on GotFocus and cleared on the first click or LostFocus, so only the click that focuses
    ''' txtInput selects all its text.
    ''' </summary>
    Private m_bGotFocus As Boolean
    Private WithEvents btnBrowse As New CmdButton.CmdButton
    Private WithEvents btnLaunchPrg As New CmdButton.CmdButton
    Private WithEvents btnCloseSelected As New CmdButton.CmdButton
    Private WithEvents btnCloseAll As New CmdButton.CmdButton
    Private WithEvents btnClose As New CmdButton.CmdButton
    ''' <summary>
    ''' Short name of the last file picked with Browse; chkAddPath swaps txtInput between this and
    ''' m_sFileFullName.
    ''' </summary>
    Private m_sFileName As String = ""
    Private m_sFileFullName As String = ""
    ''' <summary>
    ''' Separator between a file name and its arguments in item Tags and saved shortcuts; the
    ''' leading space keeps it apart from the path, e.g. "app.exe ARGS=-x".
    ''' </summary>
    Private Const ARG_PREFIX As String = " ARGS="

    ''' <summary>
    ''' Lays out the controls top-down, each placed relative to the one before it, then loads the
    ''' saved shortcuts, applies texts, fills the running-programs list and restores the saved
    ''' window size.
    ''' </summary>
    Private Sub frmLaunchFilePrg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        APPLOG.WriteLine("Program launch window opened")
        Me.Icon = APPVIEW.Icon

        Me.BackColor = BRAND.APPBG_COLOR

        'lblCaption
        Me.lblCaption.Text = ""
        Me.lblCaption.Location = New Point(10, 15)

        'gbLaunch
        Me.gbLaunch.Location = New Point(Me.lblCaption.Left, Me.lblCaption.Top + Me.lblCaption.Height)
        Me.gbLaunch.Width = 360
        Me.gbLaunch.Height = 230
        Me.gbLaunch.AllowDrop = True

        'lblWrite
        Me.lblWrite.Location = New Point(5, 10)
        'txtInput
        With Me.txtInput
            .Text = ""
            .Location = New Point(Me.lblWrite.Left, Me.lblWrite.Top + Me.lblWrite.Height)
            ' Leaves 90 px on the right for the Browse button: with Left = 5 the width is 360 - 5
            ' - 90 = 265.
            .Width = Me.gbLaunch.Width - .Left - 90
            .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        End With

        'btnBrowse
        With Me.btnBrowse
            ' The CmdButton instances are created in field initializers, not in the designer code,
            ' so they must be added to a container here before they can show.
            Me.gbLaunch.Controls.Add(Me.btnBrowse)
            .Parent = Me.gbLaunch
            .ButtonImageList = BRAND.ilstButton75_20
            ' Right-aligns Browse 5 px inside gbLaunch and anchors it to the right, so it follows
            ' the group box when the form grows.
            .Left = Me.gbLaunch.Width - .Width - 5
            .Top = Me.txtInput.Top
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right
        End With

        'Size radiobuttons
        Me.rbSizeNormal.Top = Me.txtInput.Top + Me.txtInput.Height + 5
        Me.rbSizeMaximized.Top = Me.rbSizeNormal.Top
        Me.rbSizeMinimized.Top = Me.rbSizeNormal.Top
        With Me.chkAddPath
            .Top = Me.rbSizeNormal.Top
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right
        End With

        'btnLaunchPrg
        With Me.btnLaunchPrg
            Me.gbLaunch.Controls.Add(Me.btnLaunchPrg)
            .Parent = Me.gbLaunch
            .ButtonImageList = BRAND.ilstButton150_20
            .Left = Me.txtInput.Left
            .Top = Me.rbSizeNormal.Top + Me.rbSizeNormal.Height + 5
        End With
        'lnkAddShortcut
        Me.lnkAddShortcut.Location = New Point(Me.lblWrite.Left, Me.btnLaunchPrg.Top + Me.btnLaunchPrg.Height + 20)

        'gbIcons
        Me.gbIcons.Location = New Point(Me.txtInput.Left, Me.lnkAddShortcut.Top + Me.lnkAddShortcut.Height + 10)
        ' gbIcons spans gbLaunch's width less 10 px and takes up the space below the add-shortcut
        ' link.
        Me.gbIcons.Width = Me.gbLaunch.Width - 10
        Me.gbIcons.Height = Me.gbLaunch.Height - Me.gbIcons.Top - 5
        Me.gbIcons.AllowDrop = True

        'gbLaunch
        Me.gbLaunch.Text = ""

        'lblClose
        'gbClose
        Me.lblClose.Location = New Point(Me.gbLaunch.Left + Me.gbLaunch.Width + 2, Me.lblCaption.Top)
        Me.gbClose.Text = ""
        Me.gbClose.Location = New Point(Me.lblClose.Left, Me.gbLaunch.Top)
        ' The close panel sits right of the launch panel, 40 px narrower (320 x 230 with the sizes
        ' above) and equally tall.
        Me.gbClose.Size = New Size(Me.gbLaunch.Width - 40, Me.gbLaunch.Height)


        'lblSelectInfo
        Me.lblSelectInfo.Location = Me.lblWrite.Location

        'lstPrograms
        With Me.lstPrograms
            .Location = New Point(Me.lblSelectInfo.Left, Me.lblSelectInfo.Top + Me.lblSelectInfo.Height)
            ' Leaves 60 px under lstPrograms for chkAllowSave and the two close buttons.
            .Size = New Size(Me.gbClose.Width - 20, Me.gbClose.Height - .Top - 60)
        End With

        'chkAllowSave
        With Me.chkAllowSave
            .Location = New Point(Me.lblSelectInfo.Left, Me.lstPrograms.Top + Me.lstPrograms.Height)
            .Width = Me.gbClose.Width - 20
        End With
        'btnCloseSelected
        With Me.btnCloseSelected
            Me.gbClose.Controls.Add(Me.btnCloseSelected)
            .Parent = Me.gbClose
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(10, Me.gbClose.Height - .Height - 5)
        End With
        'btnCloseAll
        With Me.btnCloseAll
            Me.gbClose.Controls.Add(Me.btnCloseAll)
            .Parent = Me.gbClose
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(Me.btnCloseSelected.Left + Me.btnCloseSelected.Width + 10, Me.btnCloseSelected.Top)
        End With
        'btnClose
        With Me.btnClose
            Me.Controls.Add(Me.btnClose)
            .Parent = Me
            .ButtonImageList = BRAND.ilstButton75_20
            ' Places Close 10 px below gbLaunch using the form width before the resize just below;
            ' gbLaunch_Resize recomputes this position whenever gbLaunch changes size.
            .Location = New Point(Me.Width - .Width - 15, Me.gbLaunch.Top + Me.gbLaunch.Height + 10)
        End With

        ' Sizes the form to wrap the close panel with a 15 px right margin and 45 px below the
        ' Close button.
        Me.Size = New Size(Me.gbClose.Left + Me.gbClose.Width + 15, Me.btnClose.Top + Me.btnClose.Height + 45)

        With Me.lblStatus
            .Location = New Point(10, Me.btnClose.Top + 5)
            .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
            .BringToFront()
            .Text = ""
        End With

        ' The computed layout size becomes the minimum, so no later resize can crowd the controls.
        Me.MinimumSize = Me.Size

        ' Bottom and Right anchors are added only after the form size is computed, so the
        ' saved-size restore at the end stretches the two group boxes, while the earlier resize
        ' left them as placed.
        Me.gbLaunch.Anchor = Me.gbLaunch.Anchor Or AnchorStyles.Bottom Or AnchorStyles.Right
        Me.gbIcons.Anchor = Me.gbIcons.Anchor Or AnchorStyles.Bottom Or AnchorStyles.Right

        'Read my tutor shortcuts and add them to the list
        Dim i As Integer
        ' Closing saves the shortcuts under keys "0".."n-1", so they are looked up by index here
        ' and any missing key is skipped; each value is split back into exe name and arguments
        ' before it is added.
        For i = 0 To APPMODEL.TutorPreference.ProgramShortcuts.Count - 1
            If APPMODEL.TutorPreference.ProgramShortcuts.ContainsKey(i.ToString) Then
                Dim sExeName As String = ""
                Dim sArgs As String = ""
                ParseArgumentsFromFilename(APPMODEL.TutorPreference.ProgramShortcuts(i.ToString), sExeName, sArgs)
                AddShortcut(sExeName, Me.ListView1, sArgs)
            End If
        Next

        ' Status texts clear themselves 3 seconds after WriteStatus enables this timer.
        Me.tmrStatusPeriod.Interval = 3000

        ' CultureChanged ends in UpdateTarget, which already refreshes lstPrograms; the next call
        ' refreshes it once more.
        CultureChanged()
        UpdateLaunchedProgramslist()

        ' Restores the size saved at closing; the window framework clamps it to MinimumSize, so a
        ' smaller saved size cannot undo the layout.
        Me.Size = APPMODEL.FilePrgTargetViewSize
    End Sub

    '---------------------------------------------------------------------------
    Private Sub frmLaunchFilePrg_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            Dim i As Integer
            Dim sFilename As String
            APPMODEL.TutorPreference.ProgramShortcuts.Clear()
            For i = 0 To Me.ListView1.Items.Count - 1
                ' The Tag holds the file name with any ARG_PREFIX suffix, so the arguments are
                ' saved too.
                sFilename = CType(Me.ListView1.Items(i).Tag, String)
                APPMODEL.TutorPreference.ProgramShortcuts.Add(i.ToString, sFilename)
            Next

            WriteTutorConfigFile(APPMODEL.TutorPreference.ConfigFileName)

            ' Size and location are saved only when the window is not minimized, so a minimized
            ' window's bounds never become the restored size.
            If (Not Me.WindowState = FormWindowState.Minimized) Then
                APPMODEL.FilePrgTargetViewSize = Me.Size
                Me.Model.FilePrgTargetViewLocation = Me.Location
            End If
        Catch ex As Exception
            APPLOG.WriteLine(Logger.MessageLevel.Exception, "frmLaunchFilePrg/frmLaunchFilePrg_Closing exception")
            LogException(ex)
        End Try
    End Sub
    Private Sub frmLaunchFilePrg_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        APPLOG.WriteLine("Program launch window closed")
    End Sub
    ''' <summary>
    ''' Escape closes the window like the Close button.
    ''' </summary>
    Private Sub frmLaunchFilePrg_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
        End Select
    End Sub

    '---------------------------------------------------------------------------
    Private Function AddShortcut(ByVal sFilename As String, ByVal lView As ListView, ByVal sArgs As String) As Boolean
        Dim bFullPath As Boolean
        Dim sShow As String
        Dim finf As System.IO.FileInfo
        Try
            ' The FileInfo constructor throws on malformed paths; such a name is shown as
            ' "Unknown" with the full text as the item label.
            finf = New System.IO.FileInfo(sFilename)
        Catch ex As Exception
            finf = Nothing
        End Try

        Dim ico As Icon = Nothing
        Dim icoHandle As IntPtr
        Try
            'Get exe icon and name
            ico = Nothing
            If finf Is Nothing Then
                bFullPath = True
                sShow = "Unknown"
            Else
                If sFilename.IndexOf(System.IO.Path.DirectorySeparatorChar) > -1 Then
                    bFullPath = True
                End If
                If finf.Name.LastIndexOf(".") > -1 Then
                    ' Cuts at the last dot: "Notepad.exe" becomes "Notepad", and "setup.v2.exe"
                    ' becomes "setup.v2".
                    sShow = finf.Name.Remove(finf.Name.LastIndexOf("."), finf.Name.Length - finf.Name.LastIndexOf("."))
                Else
                    sShow = finf.Name
                End If
                ' Also returns the native icon handle, which is released with DestroyIcon further
                ' down.
                ico = GetIconByFilename(sFilename, 0, icoHandle)
            End If
            'Test if icon was found
            If ico Is Nothing Then
                ' Icon(Type, String) loads App.ico from this assembly's resources, scoped by this
                ' form's namespace.
                ico = New Icon(Me.GetType, "App.ico")
            End If

            Dim i As Integer
            'Not yet in icon collection
            If Not m_slistIcons.ContainsValue(sShow) Then
                ImageList1.Images.Add(ico)
                i = ImageList1.Images.Count - 1
                m_slistIcons.Add(i.ToString, sShow)
                'Already exists in icon collection
            Else
                i = CInt(m_slistIcons.GetKey(m_slistIcons.IndexOfValue(sShow)))
            End If
            ' Arguments go on a second line of the item text, e.g. "app" then " ARGS=-x"; the Tag
            ' below keeps them on one line.
            Dim sArgumentString As String = ""
            If Not sArgs Is Nothing Then
                If sArgs.Length > 0 Then
                    sArgumentString = vbNewLine + ARG_PREFIX + sArgs
                End If
            End If
            'Add icon to listview
            If bFullPath Then
                ' The image index always refers to ImageList1, whichever list view receives the
                ' item.
                lView.Items.Add(sFilename + sArgumentString, i)
            Else
                lView.Items.Add(sShow + sArgumentString, i)
            End If

            ' The Tag is what launch, close, drag and save read back through
            ' ParseArgumentsFromFilename, so its format must stay "file" or "file ARGS=args".
            lView.Items(lView.Items.Count - 1).Tag = AddArgumentsToFilename(sFilename, sArgs)

            ' Releases the native handle from GetIconByFilename once the icon is in the image
            ' list; a zero handle means none was obtained.
            If Not icoHandle.ToInt32 = 0 Then
                DestroyIcon(icoHandle)
            End If
            lView.Refresh()
            AddShortcut = True
        Catch ex As Exception
            LogException(ex)
            AddShortcut = False
        End Try
    End Function
    ''' <summary>
    ''' Appends ARG_PREFIX and the arguments only when there are some: ("app.exe", "-x") gives
    ''' "app.exe ARGS=-x", while ("app.exe", Nothing) or ("app.exe", "") gives "app.exe".
    ''' </summary>
    Private Function AddArgumentsToFilename(ByVal sFileName As String, ByVal sArgs As String) As String
        If sArgs Is Nothing Then
            AddArgumentsToFilename = sFileName
            Exit Function
        ElseIf sArgs.Length = 0 Then
            AddArgumentsToFilename = sFileName
            Exit Function
        End If
        AddArgumentsToFilename = sFileName + ARG_PREFIX + sArgs
    End Function
    ''' <summary>
    ''' Inverse of AddArgumentsToFilename, split at the last ARG_PREFIX: "c:\x\app.exe ARGS=-f
    ''' a.txt" yields "c:\x\app.exe" and "-f a.txt". Without the prefix, the whole text is the file
    ''' name and sArgs becomes Nothing, which AddShortcut and AddArgumentsToFilename treat as no
    ''' arguments.
    ''' </summary>
    Private Function ParseArgumentsFromFilename(ByVal sSourceFileName As String, ByRef sFileName As String, ByRef sArgs As String) As Boolean
        If sSourceFileName.LastIndexOf(ARG_PREFIX) > -1 Then
            sFileName = sSourceFileName.Remove(sSourceFileName.LastIndexOf(ARG_PREFIX), sSourceFileName.Length - sSourceFileName.LastIndexOf(ARG_PREFIX))
            sArgs = sSourceFileName.Substring(sSourceFileName.LastIndexOf(ARG_PREFIX) + ARG_PREFIX.Length)
        Else
            sFileName = sSourceFileName
            sArgs = Nothing
        End If
    End Function

    '---------------------------------------------------------------------------
    Friend Sub CultureChanged()
        Me.Text = LOCAL.Text("PRGLAUNCH_TITLE", "Program launch")
        Me.lblWrite.Text = LOCAL.Text("PRGLAUNCH_WRITEORBROWSE", "Write or browse a program name")
        Me.btnLaunchPrg.ButtonText = LOCAL.Text("PRGLAUNCH_BTN_LAUNCH", "Launch")
        Me.btnBrowse.ButtonText = LOCAL.Text("PRGLAUNCH_BTN_BROWSE", "Browse")
        Me.rbSizeNormal.Text = LOCAL.Text("PRGLAUNCH_NORMAL", "Normal")
        ' Each radio button is as wide as its measured text plus 20 px for the glyph, and the next
        ' one starts 5 px after it, so longer translations push the row rightwards.
        Dim w As Integer = GetTextLength(Me.rbSizeNormal.Text) + 20
        Me.rbSizeNormal.Width = w
        Me.rbSizeMaximized.Text = LOCAL.Text("PRGLAUNCH_MAXIMIZED", "Maximized")
        w = GetTextLength(Me.rbSizeMaximized.Text) + 20
        Me.rbSizeMaximized.Width = w
        Me.rbSizeMaximized.Left = Me.rbSizeNormal.Left + Me.rbSizeNormal.Width + 5
        Me.rbSizeMinimized.Text = LOCAL.Text("PRGLAUNCH_MINIMIZED", "Minimized")
        w = GetTextLength(Me.rbSizeMinimized.Text) + 20
        Me.rbSizeMinimized.Width = w
        Me.rbSizeMinimized.Left = Me.rbSizeMaximized.Left + Me.rbSizeMaximized.Width + 5
        Me.chkAddPath.Text = LOCAL.Text("PRGLAUNCH_CHK_ADDPATH", "Add path")
        Me.chkAddPath.Left = Me.rbSizeMinimized.Left + Me.rbSizeMinimized.Width
        ' The checkbox fills the rest of the row up to the Browse button's right edge.
        Me.chkAddPath.Width = Me.btnBrowse.Left + Me.btnBrowse.Width - Me.chkAddPath.Left

        Me.lnkAddShortcut.Text = LOCAL.Text("PRGLAUNCH_SAVE_ICON", "Save program shortcut to shortcuts list")
        Me.lblClose.Text = LOCAL.Text("PRGLAUNCH_CLOSE_PRG", "Close launched programs from students")
        Me.lblSelectInfo.Text = LOCAL.Text("PRGLAUNCH_SELECT_CLOSE", "Selet program(s) to close")
        Me.btnCloseSelected.ButtonText = LOCAL.Text("PRGLAUNCH_BTN_CLOSE", "Close")
        Me.btnCloseAll.ButtonText = LOCAL.Text("PRGLAUNCH_BTN_CLOSE_ALL", "Close all")
        Me.chkAllowSave.Text = LOCAL.Text("PRGLAUNCH_ALLOW_SAVE", "Allow students save their work before closing")
        Me.gbIcons.Text = LOCAL.Text("PRGLAUNCH_SHORTCUTS", "Shortcuts (Double-click to launch)")
        Me.mnuLaunch.Text = LOCAL.Text("PRGLAUNCH_MENU_LAUNCHTO", "Launch program to students")
        Me.mnuRemove.Text = LOCAL.Text("PRGLAUNCH_MENU_REMOVE", "Remove shortcut")
        Me.btnClose.ButtonText = LOCAL.Text("PRGLAUNCH_BTN_CLOSE", "Close")
        ' The caption names the current target in the current language, so it is rebuilt here as
        ' well.
        UpdateTarget()
    End Sub

    '---------------------------------------------------------------------------
    Private Function GetPathProgram(ByVal sFile As String) As String
        Dim sPath As String
        Try
            ' A path given with a directory that does not exist returns "" without any PATH
            ' search.
            If sFile.LastIndexOf(System.IO.Path.DirectorySeparatorChar) > 0 Then
                Dim fLook As New System.IO.FileInfo(sFile)
                If fLook.Exists Then
                    GetPathProgram = fLook.FullName
                    Exit Function
                End If
            Else
                ' Windows reads the name in any case; elsewhere the variable is PATH.
                sPath = System.Environment.GetEnvironmentVariable("PATH").ToString
                If sPath.Length > 0 Then
                    Dim sStr As String()
                    ' Directories are tried in PATH order and the first hit wins: with PATH
                    ' "C:\Windows;C:\Tools", "calc.exe" resolves to "C:\Windows\calc.exe" if it
                    ' exists there.
                    sStr = sPath.Split(System.IO.Path.PathSeparator)
                    Dim i As Integer
                    For i = 0 To sStr.Length - 1
                        Dim fLook As New System.IO.FileInfo(sStr(i) + System.IO.Path.DirectorySeparatorChar + sFile)
                        If fLook.Exists Then
                            GetPathProgram = fLook.FullName
                            Exit Function
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' If PATH is not set, GetEnvironmentVariable returns Nothing and ToString throws; that
            ' case, like any other failure, is logged and ends with "".
            LogException(ex)
        End Try
        GetPathProgram = ""
    End Function

    '---------------------------------------------------------------------------
    Private Function GetProgramFileinfo() As System.IO.FileInfo
        ' Static locals keep the last choice across Browse clicks on this form instance, so the
        ' dialog reopens on the previous file.
        Static PREVFILE As String
        Static PREVDIR As String
        Dim ofd As New System.Windows.Forms.OpenFileDialog()
        WriteStatus(LOCAL.Text("PRGLAUNCH_BROWSING", "Browsing program to launch"))
        Dim dlgResult As DialogResult

        With ofd
            .InitialDirectory = PREVDIR
            .FileName = PREVFILE
            .Title = LOCAL.Text("PRGLAUNCH_SELECT_PRG", "Select program to launch")
            .Filter = "Exe (*.EXE)|*.EXE"
            .Multiselect = False
            .CheckFileExists = True
            dlgResult = .ShowDialog()
            PREVFILE = .FileName
        End With
        ' Any result other than Cancel counts as a choice.
        If Not (dlgResult = Windows.Forms.DialogResult.Cancel) Then
            Dim fRet As New System.IO.FileInfo(PREVFILE)
            m_sFileName = fRet.Name
            m_sFileFullName = fRet.FullName
            GetProgramFileinfo = fRet
        Else
            GetProgramFileinfo = Nothing
        End If
    End Function

    '---------------------------------------------------------------------------
    Public Sub UpdateTarget()
        If Model.FilePrgTarget.GetType Is MYWORKSTATION.GetType Then
            With CType(Model.FilePrgTarget, clsUser)
                Me.lblCaption.Text = LOCAL.Text("PRGLAUNCH_LAUNCHTO_STUD", "Launch program to student") + " " + .Name
            End With
        ElseIf Model.FilePrgTarget.GetType Is APPMODEL.ActiveSession.GetType Then
            With CType(Model.FilePrgTarget, clsSession)
                Me.lblCaption.Text = LOCAL.Text("PRGLAUNCH_LAUNCHTO_SES", "Launch program to students in session") + " " + .Label
            End With
        Else
            Me.lblCaption.Text = LOCAL.Text("PRGLAUNCH_LAUNCHTO_ALL", "Launch program to all students")
        End If
        'Remove previous programs
        UpdateLaunchedProgramslist()
    End Sub

    '---------------------------------------------------------------------------
    Private Sub SendLaunchCommand(ByVal sPlainFileName As String, ByVal sArguments As String)
        Dim sWndState As String = ""
        Dim ppbCmd As New STM.Objects.PropertyBag
        Dim bNetDisabled As Boolean
        Dim sl As New SortedList()
        Dim appMode As Integer

        ' Property path of the target's application management mode, below the workstation
        ' programs path.
        Dim stateAppMode As String = STM.Names.Workstation.Programs._Path + STM.Names._Separator + CMCCommon.CMCCommonDefs.RROBJ_WKSCTRL_PROP_APP_MAN_MODE

        ' Each branch reads the same three values from its target: the internet-disabled flag, the
        ' blocked-application list and the application mode.
        If (Model.FilePrgTarget.GetType Is MYWORKSTATION.GetType) Then
            Dim usr As clsUser = DirectCast(Model.FilePrgTarget, clsUser)
            bNetDisabled = CType(usr.GetSTMProperty(MySTM.PN_NET_DISABLED), Boolean)
            sl = usr.GetBlockedApps(True)
            appMode = CType(usr.GetSTMProperty(stateAppMode), Integer)
        ElseIf (Model.FilePrgTarget.GetType Is APPMODEL.ActiveSession.GetType) Then
            Dim sess As clsSession = DirectCast(Model.FilePrgTarget, clsSession)
            bNetDisabled = CType(sess.GetSTMProperty(MySTM.PN_NET_DISABLED), Boolean)
            sl = sess.GetBlockedApps(True)
            appMode = CType(sess.GetSTMProperty(stateAppMode), Integer)

        Else
            sl = MySTM.GetBlockedApps(True)
            bNetDisabled = CType(MySTM.GetClassroomProperty(MySTM.PN_NET_DISABLED), Boolean)
            appMode = CType(MySTM.GetClassroomProperty(stateAppMode), Integer)

        End If

        ' With the internet disabled, the bare exe name is looked up in APPMODEL.InternetBrowsers:
        ' "c:\apps\browser.exe" is checked as "browser.exe".
        If bNetDisabled Then
            Dim exeFileName As String
            If sPlainFileName.IndexOf(System.IO.Path.DirectorySeparatorChar) > 0 Then
                exeFileName = sPlainFileName.Substring(sPlainFileName.LastIndexOf(System.IO.Path.DirectorySeparatorChar) + 1)
            Else
                exeFileName = sPlainFileName
            End If
            If APPMODEL.InternetBrowsers.IndexOf(exeFileName) >= 0 Then
                MessageBox.Show(LOCAL.Text("PRGLAUNCH_DLG_BLOCKED_PRG", "This program cannot be launched, because the internet is disabled from current students. To launch this program, please enable the internet first.") + vbNewLine + vbNewLine +
                    LOCAL.Text("PRGLAUNCH_ADDICONDLG_2", "Program:") + " " + exeFileName, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If

        ' In deny mode the whole name passed in is compared case-insensitively with each blocked
        ' entry, so "NOTEPAD.EXE" matches "notepad.exe", while a full path matches only an entry
        ' with the same path.
        If appMode = CInt(CMCCommon.CMCCommonDefs.RROBJ_WKS_APP_MODE_DENY) Then

            For i As Integer = 0 To sl.Count - 1
                Dim appname As String = CType(sl.GetByIndex(i), String)
                appname = appname.ToLowerInvariant
                If appname.Equals(sPlainFileName.ToLowerInvariant) Then
                    MessageBox.Show(LOCAL.Text("PRGLAUNCH_DLG_LAUNCHED_APP", "Cannot launch this application, because it is currently blocked. Please allow application execution from the 'Block application' - window first.") + vbNewLine + vbNewLine +
                        sPlainFileName, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                    Exit Sub
                End If
            Next

        End If
        ' The checked size radio button chooses the window state; with none checked the state
        ' stays "".
        If rbSizeMaximized.Checked Then
            sWndState = CMCCommon.CMCCommonDefs.RROBJ_WNDSTATE_NAME_MAXIMIZED
        End If
        If rbSizeMinimized.Checked Then
            sWndState = CMCCommon.CMCCommonDefs.RROBJ_WNDSTATE_NAME_MINIMIZED
        End If
        If rbSizeNormal.Checked Then
            sWndState = CMCCommon.CMCCommonDefs.RROBJ_WNDSTATE_NAME_RESTORED
        End If

        ' Program name, requested state "started", window state and arguments make up the command
        ' that MySTM.LaunchProgram sends to the target.
        ppbCmd.SetProperty(CMCCommon.CMCCommonDefs.RROBJ_PRGCTRL_PROP_PROGNAME, sPlainFileName)
        ppbCmd.SetProperty(CMCCommon.CMCCommonDefs.RROBJ_PRGCTRL_PROP_PROGSTATE, CMCCommon.CMCCommonDefs.RROBJ_PRGSTATE_NAME_STARTED)
        ppbCmd.SetProperty(CMCCommon.CMCCommonDefs.RROBJ_PRGCTRL_PROP_PROGWINDOW, sWndState)
        ppbCmd.SetProperty(CMCCommon.CMCCommonDefs.RROBJ_PRGCTRL_PROP_ARGUMENTS, sArguments)

        If MySTM.LaunchProgram(Model.FilePrgTarget, ppbCmd) Then

            WriteStatus(LOCAL.Text("PRGLAUNCH_LAUNCH_DONE", "Launching program done"))


        Else
            WriteStatus(LOCAL.Text("PRGLAUNCH_LAUNCH_FAILED", "Launching program failed"), True)
        End If
    End Sub

    '---------------------------------------------------------------------------
    Public Sub UpdateLaunchedProgramslist()
        Dim sll As STM.Objects.IStateList
        If Model.FilePrgTarget.GetType Is MYWORKSTATION.GetType Then
            Dim usr As clsUser = CType(Model.FilePrgTarget, clsUser)
            If usr.STMUser Is Nothing Then Exit Sub


            sll = DirectCast(usr.STMUser, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(STM.Names.Workstation.Programs._Path)
        ElseIf Model.FilePrgTarget.GetType Is APPMODEL.ActiveSession.GetType Then
            Dim sess As clsSession = CType(Model.FilePrgTarget, clsSession)
            If sess.STMSession Is Nothing Then Exit Sub

            sll = DirectCast(sess.STMSession, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(STM.Names.Workstation.Programs._Path)
        Else
            If MySTM.Classroom Is Nothing Then Exit Sub

            sll = DirectCast(MySTM.Classroom, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(STM.Names.Workstation.Programs._Path)
        End If


        'Clear the listbox
        Me.lstPrograms.Items.Clear()
        Dim l As Integer
        Dim sProgName As String

        If Not sll Is Nothing Then
            For l = 0 To sll.Count - 1
                sProgName = CType(sll.GetStateListInterface(l).Type, String)
                ' Only children whose type clsAppController.IsProgramName accepts become rows.
                If clsAppController.IsProgramName(sProgName) Then
                    ' Arguments are stored as a property named "<program><separator>ARGS" in the
                    ' same state list.
                    Dim argStr As String = CType(sll.GetProperty(sProgName + STM.Names._Separator + "ARGS"), String)
                    If Not argStr Is Nothing AndAlso argStr.Length > 0 Then
                        argStr = CType(sll.GetProperty(sProgName + STM.Names._Separator + "ARGS"), String)
                    End If
                    ' Using AddShortcut gives these rows the same Tag format as the shortcuts,
                    ' which ClosePrograms and dragging depend on.
                    AddShortcut(sProgName, Me.lstPrograms, argStr)
                End If
            Next
        End If

    End Sub

    '---------------------------------------------------------------------------
    Private Sub ClosePrograms(ByVal bAll As Boolean)

        Dim it As ListViewItem
        Dim bStarted As Boolean
        Dim cnt As Integer
        Dim sFileName As String = ""
        Dim sArgs As String = ""
        For Each it In Me.lstPrograms.Items
            If it.Selected Or bAll Then
                cnt += 1
                ' Only the file name part of the Tag is used; the arguments are not needed to
                ' close a program.
                ParseArgumentsFromFilename(CType(it.Tag, String), sFileName, sArgs)

                If Model.FilePrgTarget.GetType Is MYWORKSTATION.GetType Then
                    Dim usr As clsUser = CType(Model.FilePrgTarget, clsUser)
                    ' A target whose STM object is gone ends the method without any status
                    ' message.
                    If usr.STMUser Is Nothing Then Exit Sub

                    bStarted = MySTM.CloseProgram(usr, sFileName, Me.chkAllowSave.Checked)
                ElseIf Model.FilePrgTarget.GetType Is APPMODEL.ActiveSession.GetType Then
                    Dim sess As clsSession = CType(Model.FilePrgTarget, clsSession)
                    If sess.STMSession Is Nothing Then Exit Sub

                    bStarted = MySTM.CloseProgram(sess, sFileName, Me.chkAllowSave.Checked)
                Else
                    If MySTM.Classroom Is Nothing Then Exit Sub

                    bStarted = MySTM.CloseProgram(sFileName, Me.chkAllowSave.Checked)
                End If
            End If
        Next

        ' Zero means nothing was selected.
        If cnt = 0 Then
            WriteStatus(LOCAL.Text("PRGLAUNCH_NOPRG", "No programs selected!"), True)
        Else

            ' bStarted holds the result of the last CloseProgram call made in the loop.
            If bStarted Then
                WriteStatus(LOCAL.Text("PRGLAUNCH_CLOSING_DONE", "Closing program done"))
            Else
                WriteStatus(LOCAL.Text("PRGLAUNCH_CLOSING_FAILED", "Closing program failed"), True)
            End If

        End If
    End Sub

    '---------------------------------------------------------------------------
    Private Function GetFileByText(ByVal sText As String, ByRef retFile As System.IO.FileInfo, ByRef sArgString As String, ByRef sExeName As String) As Boolean
        Dim sPath As String = ""
        Dim fExistingFile As Boolean
        Dim sSplittedText() As String
        Dim fInfoSplitted As System.IO.FileInfo = Nothing
        'First test if file exists via given path
        sSplittedText = sText.Split(Chr(34))
        'If arguments
        If sSplittedText.Length > 1 Then
            ' Splitting on the quote character separates name and arguments: app "-f x.txt" splits
            ' into "app ", "-f x.txt", "" and gives the name "app" and the arguments "-f x.txt".
            sText = sSplittedText(0).Trim
            sArgString = sSplittedText(1)
        End If

        ' The name is lowercased and ".exe" appended when missing: "Notepad" becomes
        ' "notepad.exe".
        If sText.ToUpperInvariant.EndsWith(".EXE") Then
            sExeName = sText.ToLower.Trim
        Else
            sExeName = sText.ToLower.Trim + ".exe"
        End If

        ' Tries the given path or the PATH directories first.
        sPath = GetPathProgram(sExeName)
        If sPath.Length > 0 Then
            fInfoSplitted = New System.IO.FileInfo(sPath)
            fExistingFile = True
        End If

        If Not fExistingFile Then
            ' Falls back to clsRegLocalMachine.GetAppPathByName when neither the path nor PATH
            ' finds the file.
            If clsRegLocalMachine.GetAppPathByName(sExeName, sPath) Then
                fInfoSplitted = New System.IO.FileInfo(sPath)
                fExistingFile = True
            End If
        End If

        ' True only when a path was resolved and the file exists there.
        If fExistingFile AndAlso fInfoSplitted.Exists Then
            retFile = fInfoSplitted
            GetFileByText = True
        Else
            GetFileByText = False
        End If
    End Function

    '---------------------------------------------------------------------------
    Private Sub WriteStatus(ByVal sText As String, Optional ByVal bHilight As Boolean = False)
        Me.lblStatus.Text = sText
        If bHilight Then
            Me.lblStatus.ForeColor = Color.Red
        Else
            Me.lblStatus.ForeColor = BRAND.THISBRAND_LINECOLOR
        End If
        tmrStatusPeriod.Enabled = True
    End Sub

    ''' <summary>
    ''' Application model that supplies FilePrgTarget and the saved location for this window.
    ''' </summary>
    Public Property Model() As clsAppModel
        Get
            Return m_oModel
        End Get
        Set(ByVal Value As clsAppModel)
            m_oModel = Value
        End Set
    End Property

    ''' <summary>
    ''' Fills txtInput from the open-file dialog, with the full path or only the file name depending
    ''' on chkAddPath.
    ''' </summary>
    Private Sub btnBrowse_ButtonMouseClick(ByVal sender As Object) Handles btnBrowse.ButtonMouseClick
        Dim filInfo As System.IO.FileInfo = GetProgramFileinfo()
        If filInfo Is Nothing Then
            WriteStatus(LOCAL.Text("PRGLAUNCH_BROWSING_CANCELED", "Browsing program canceled"))
            Exit Sub
        Else
            WriteStatus(LOCAL.Text("PRGLAUNCH_BROWSING_DONE", "Browsing program done"))
        End If
        If Me.chkAddPath.Checked Then
            Me.txtInput.Text = filInfo.FullName
        Else
            Me.txtInput.Text = filInfo.Name
        End If
    End Sub
    ''' <summary>
    ''' Launches whatever txtInput names. It sends fExe, the lowercased name with ".exe" that
    ''' GetFileByText produced, and the quoted arguments, whether or not the file was found on this
    ''' computer.
    ''' </summary>
    Private Sub btnLaunchPrg_ButtonMouseClick(ByVal sender As Object) Handles btnLaunchPrg.ButtonMouseClick
        Dim fInfo As System.IO.FileInfo = Nothing
        If Me.txtInput.Text.Length = 0 Then
            WriteStatus(LOCAL.Text("PRGLAUNCH_NOPRG", "No program selected"), True)
            Exit Sub
        End If
        Dim fExe, sArgString As String
        sArgString = ""
        fExe = ""
        If Me.txtInput.Text.ToLower.StartsWith("metro:") Then
            ' metro:twitter  metro:bing   etc
            fExe = "explorer.exe"
            GetFileByText(fExe + " """ + Me.txtInput.Text.Substring(6) + "://""", fInfo, sArgString, fExe)
        Else
            GetFileByText(Me.txtInput.Text, fInfo, sArgString, fExe)
        End If
        SendLaunchCommand(fExe, sArgString)

    End Sub
    ''' <summary>
    ''' Closes only the rows selected in lstPrograms.
    ''' </summary>
    Private Sub btnCloseSelected_ButtonMouseClick(ByVal sender As Object) Handles btnCloseSelected.ButtonMouseClick
        ClosePrograms(False)
    End Sub
    ''' <summary>
    ''' Closes every row in lstPrograms.
    ''' </summary>
    Private Sub btnCloseAll_ButtonMouseClick(ByVal sender As Object) Handles btnCloseAll.ButtonMouseClick
        ClosePrograms(True)
    End Sub
    Private Sub btnClose_ButtonMouseClick(ByVal sender As Object) Handles btnClose.ButtonMouseClick
        Me.Close()
    End Sub

#Region "Icon groupbox"
    ''' <summary>
    ''' External drags are accepted only when they carry files, and drags from lstPrograms are
    ''' always accepted; a drag started in ListView1 itself sets no effect here.
    ''' </summary>
    Private Sub ListView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragEnter
        If m_sDragSource Is Nothing Then
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If
        ElseIf m_sDragSource Is Me.lstPrograms Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    '---------------------------------------------------------------------------
    Private Sub ListView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragDrop
        Dim i As Integer
        Dim sFiles() As String

        Try
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                Dim oSH As New WshShell()
                Dim wshShortcut As IWshShortcut

                APPLOG.WriteLine("Drag-Dropping shortcuts to program list...")

                ' FileDrop data is a string array of paths, or of Tags for in-form drags.
                sFiles = e.Data.GetData(DataFormats.FileDrop)
                For i = 0 To sFiles.Length - 1
                    If m_sDragSource Is Nothing Then

                        ' The first non-.lnk file aborts the whole drop, and later files in the
                        ' same drop are not processed.
                        If Not sFiles(i).ToUpper.EndsWith(".LNK") Then
                            WriteStatus(LOCAL.Text("PRGLAUNCH_ADDICON_FAILED", "Adding shortcut failed"))

                            MessageBox.Show(LOCAL.Text("PRGLAUNCH_ADDICON_FAILED", "Adding shortcut failed") + ". " + LOCAL.Text("PRGLAUNCH_DLG_NOT_SHORTCUT", "Only program shortcuts can be added to shortcuts list."), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Information)

                            APPLOG.WriteLine("Drag-Dropping shortcut to program list denied. Wrong file type.")
                            Exit Sub
                        End If
                        ' CreateShortcut on an existing .lnk path loads that shortcut, so
                        ' TargetPath holds the program it points to.
                        wshShortcut = oSH.CreateShortcut(sFiles(i))
                        ' Shortcuts whose target lies in an "\Installer\" folder are refused with
                        ' a message.
                        If wshShortcut.TargetPath.LastIndexOf("\Installer\") > 0 Then
                            MessageBox.Show(LOCAL.Text("PRGLAUNCH_WRONG_SC", "This shortcut was a Windows Installer shortcut and the target program cannot be resolved. Use Windows shortcuts instead."), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Information)

                            APPLOG.WriteLine("Drag-Dropping shortcut to program list denied. Wrong file type.")
                            Exit Sub
                        End If
                        'Without Sleep sometimes causes wrong icon to be selected
                        Sleep(50)
                        ' The shortcut's own arguments are not read; only its target path is
                        ' added.
                        If AddShortcut(wshShortcut.TargetPath, Me.ListView1, Nothing) Then
                            WriteStatus(LOCAL.Text("PRGLAUNCH_ADDICON_DONE", "Adding shortcut done"))
                            APPLOG.WriteLine("Drag-Dropping shortcuts to program list succeeded. Added: " + wshShortcut.TargetPath)
                        Else
                            WriteStatus(LOCAL.Text("PRGLAUNCH_ADDICON_FAILED", "Adding shortcut failed"))
                            APPLOG.WriteLine("Drag-Dropping shortcut failed. File: " + wshShortcut.TargetPath)
                            MessageBox.Show(LOCAL.Text("PRGLAUNCH_ADDICONDLG_1", "System could not find given program!") + vbNewLine + vbNewLine + LOCAL.Text("PRGLAUNCH_ADDICONDLG_2", "Program:") + " " + wshShortcut.TargetPath, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    Else
                        ' The dropped strings are the source rows' Tags, so any ARG_PREFIX suffix
                        ' stays inside the stored file name and survives the save at closing. All
                        ' files are handled here at once, so the outer loop is left afterwards.
                        Dim j As Integer
                        For j = 0 To sFiles.Length - 1
                            AddShortcut(sFiles(j), Me.ListView1, Nothing)
                        Next
                        m_sDragSource = Nothing
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            WriteStatus(LOCAL.Text("PRGLAUNCH_ADDICON_FAILED", "Adding shortcut failed"), True)
            APPLOG.WriteLine(Logger.MessageLevel.Exception, "frmLaunchFilePrg/ListView1_DragDrop exception")
            LogException(ex)
        End Try
    End Sub

    '---------------------------------------------------------------------------
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Me.tmrMenuDelay.Enabled = False

        Dim sFileName As String = ""
        Dim sArgs As String = ""
        ParseArgumentsFromFilename(CType(Me.ListView1.SelectedItems(0).Tag, String), sFileName, sArgs)
        SendLaunchCommand(sFileName, sArgs)
    End Sub

    '---------------------------------------------------------------------------
    Private Sub ListView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyDown
        If e.KeyCode = Keys.Delete Then
            Dim it As ListViewItem
            Dim i As Integer
            For i = 0 To Me.ListView1.SelectedItems.Count - 1
                it = Me.ListView1.SelectedItems(i)
                Me.ListView1.Items.Remove(it)
            Next
        End If
    End Sub

    '---------------------------------------------------------------------------
    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Click
        Dim it As ListViewItem
        If Not Me.tmrMenuDelay.Enabled Then
            For Each it In Me.ListView1.Items
                If it.Selected Then
                    Me.m_iconRect = it.Bounds
                    Me.tmrMenuDelay.Enabled = True
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region

#Region "Current programs listbox"
    ''' <summary>
    ''' Delete on the running-programs list lists the selected rows in a confirmation box and closes
    ''' them only on Yes.
    ''' </summary>
    Private Sub lstPrograms_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstPrograms.KeyDown
        Dim it As ListViewItem
        If e.KeyCode = Keys.Delete Then

            Try

                Dim sb As New System.Text.StringBuilder


                For Each it In lstPrograms.Items
                    If it.Selected Then
                        ' The first column holds the display text AddShortcut set, including any
                        ' arguments line.
                        sb.Append(vbNewLine + it.SubItems(0).Text.ToString(System.Globalization.CultureInfo.InvariantCulture))
                    End If
                Next

                ' Nothing selected, so no dialog is shown.
                If sb.Length = 0 Then Exit Sub

                If MessageBox.Show(LOCAL.Text("PRGLAUNCH_DLG_CLOSE_PRG", "Would you like to close launched program(s) from students?") + vbNewLine + sb.ToString, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    ClosePrograms(False)
                End If

            Catch ex As Exception
                APPLOG.WriteLine(Logger.MessageLevel.Exception, "frmLaunchFilePrg/lstPrograms_KeyDown exception")
                LogException(ex)
            End Try

        End If
    End Sub

    '---------------------------------------------------------------------------
    Private Sub lstPrograms_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lstPrograms.ItemDrag, ListView1.ItemDrag
        Try
            Dim lv As ListView = Nothing
            Dim itm As ListViewItem
            ' Set the drag source to the appropriate ListView
            lv = DirectCast(sender, ListView)
            Dim sDragFiles As String() = New String(lv.SelectedItems.Count - 1) {}
            Dim i As Integer = 0
            For Each itm In lv.SelectedItems
                sDragFiles(i) = CType(itm.Tag, String)
                i += 1
            Next
            Dim dobj As New DataObject
            ' SetData with autoConvert True lets drop targets read the array in compatible formats
            ' as well.
            dobj.SetData(DataFormats.FileDrop, True, sDragFiles)
            ' Cleared by a drop on ListView1 that takes the internal branch, by any drop on
            ' txtInput, or when the drag ends.
            m_sDragSource = lv
            ' DoDragDrop returns only after the drop or cancel, so every drop handler runs while
            ' m_sDragSource still names this list view.
            lv.DoDragDrop(dobj, DragDropEffects.Copy)
            m_sDragSource = Nothing
        Catch ex As Exception
            APPLOG.WriteLine(Logger.MessageLevel.Exception, "frmLaunchFilePrg/lstPrograms_ItemDrag exception")
            LogException(ex)
        End Try
    End Sub
#End Region

#Region "Context menu"
    ''' <summary>
    ''' Context-menu launch of the first selected shortcut, the same as a double click.
    ''' </summary>
    Private Sub mnuLaunch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLaunch.Click
        Me.tmrMenuDelay.Enabled = False
        Dim sFileName As String = ""
        Dim sArgs As String = ""
        ParseArgumentsFromFilename(CType(Me.ListView1.SelectedItems(0).Tag, String), sFileName, sArgs)
        SendLaunchCommand(sFileName, sArgs)
    End Sub
    ''' <summary>
    ''' Removes the first selected shortcut; the saved list changes when the window closes.
    ''' </summary>
    Private Sub mnuRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemove.Click
        Me.ListView1.SelectedItems(0).Remove()
    End Sub
#End Region

#Region "Program name textbox"
    ''' <summary>
    ''' Text and files can both be dropped on the program box.
    ''' </summary>
    Private Sub txtInput_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtInput.DragEnter
        If e.Data.GetDataPresent(DataFormats.Text) Or e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    ''' <summary>
    ''' Puts dropped text, or the first dropped file, into txtInput. File data is handled after text
    ''' and overwrites it, and m_sDragSource is always cleared at the end.
    ''' </summary>
    Private Sub txtInput_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtInput.DragDrop


        Try
            If (e.Data.GetDataPresent(DataFormats.Text)) Then
                'write to our control  
                Dim str As String
                str = e.Data.GetData(DataFormats.Text)
                ' Removes surrounding quotes: a dropped "c:\my apps\app.exe" becomes c:\my
                ' apps\app.exe.
                Me.txtInput.Text = str.TrimEnd(Chr(34))
                Me.txtInput.Text = Me.txtInput.Text.TrimStart(Chr(34))
            End If
        Catch ex As Exception
            WriteStatus(LOCAL.Text("PRGLAUNCH_ADDICON_FAILED", "Dropping text failed"))
        End Try


        Try


            If e.Data.GetDataPresent(DataFormats.FileDrop) Then 'If is dropping just one file 
                Dim i As Integer
                Dim sFiles() As String
                Dim oSH As New WshShell()
                Dim wshShortcut As IWshShortcut

                APPLOG.WriteLine("Drag-Dropping shortcuts to text input ...")


                sFiles = e.Data.GetData(DataFormats.FileDrop)
                For i = 0 To sFiles.Length - 1
                    Dim sExeName As String = ""
                    Dim sArgs As String = ""
                    Dim sDirectPath As String = sFiles(i)
                    If m_sDragSource Is Nothing Then
                        sExeName = sDirectPath
                        ' An external non-.lnk file goes into the box as its path.
                        If Not sExeName.ToUpper.EndsWith(".LNK") Then
                            Me.txtInput.Text = sDirectPath
                            Exit Sub
                        End If
                        wshShortcut = oSH.CreateShortcut(sExeName)
                        If wshShortcut.TargetPath.LastIndexOf("\Installer\") > 0 Then
                            MessageBox.Show(LOCAL.Text("PRGLAUNCH_WRONG_SC", "This shortcut was a Windows Installer shortcut and the target program cannot be resolved. Use Windows shortcuts instead."), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        ' A .lnk is replaced by its target path; an Installer shortcut is refused
                        ' the same way as on ListView1.
                        sExeName = wshShortcut.TargetPath
                    Else
                        ' An in-form drag carries Tags, so the arguments are put back in quotes
                        ' for GetFileByText: "app.exe ARGS=-x" becomes app.exe "-x".
                        ParseArgumentsFromFilename(sDirectPath, sExeName, sArgs)
                        If Not sArgs Is Nothing Then
                            sExeName = sExeName + " """ + sArgs + """"
                        End If
                    End If

                    Me.txtInput.Text = sExeName

                    ' Only the first dropped file is used.
                    Exit For
                Next
            End If
        Catch ex As Exception
            WriteStatus(LOCAL.Text("PRGLAUNCH_ADDICON_FAILED", "Adding shortcut failed"), True)
            APPLOG.WriteLine(Logger.MessageLevel.Exception, "frmLaunchFilePrg/ListView1_DragDrop exception")
            LogException(ex)
        Finally
            m_sDragSource = Nothing
        End Try
    End Sub
#End Region

#Region "Launch controls"
    ''' <summary>
    ''' Opens the launch menu horizontally centered over the clicked item's top edge: bounds Left
    ''' 10, Width 60, Top 30 give the point (40, 30).
    ''' </summary>
    Private Sub tmrMenuDelay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrMenuDelay.Tick
        Me.tmrMenuDelay.Enabled = False
        Dim it As ListViewItem
        For Each it In Me.ListView1.Items
            If it.Selected Then
                Me.cMenuLaunch.Show(Me.ListView1, New Point(CType(m_iconRect.Left + (m_iconRect.Width / 2), Integer), m_iconRect.Top))
            End If
        Next
    End Sub

    '---------------------------------------------------------------------------
    Private Sub tmrStatusPeriod_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStatusPeriod.Tick
        Me.tmrStatusPeriod.Enabled = False
        Me.lblStatus.Text = ""
    End Sub

    '---------------------------------------------------------------------------
    Private Sub gbLaunch_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles gbLaunch.Resize
        Me.lblClose.Location = New Point(Me.gbLaunch.Left + Me.gbLaunch.Width + 2, Me.lblCaption.Top)
        Me.gbClose.Location = New Point(Me.lblClose.Left, Me.gbLaunch.Top)
        Me.gbClose.Height = Me.gbLaunch.Height
        Me.lstPrograms.Size = New Size(Me.gbClose.Width - 20, Me.gbClose.Height - Me.lstPrograms.Top - 60)

        Me.chkAllowSave.Location = New Point(Me.lblSelectInfo.Left, Me.lstPrograms.Top + Me.lstPrograms.Height)
        Me.chkAllowSave.Width = Me.gbClose.Width - 20

        Me.btnCloseSelected.Location = New Point(10, Me.gbClose.Height - Me.btnCloseSelected.Height - 5)
        Me.btnCloseAll.Location = New Point(Me.btnCloseSelected.Left + Me.btnCloseSelected.Width + 10, Me.btnCloseSelected.Top)
        ' Keeps the Close button 20 px from the form's right edge and 10 px below gbLaunch.
        Me.btnClose.Location = New Point(Me.Width - btnClose.Width - 20, Me.gbLaunch.Top + Me.gbLaunch.Height + 10)
    End Sub
#End Region

    ''' <summary>
    ''' Saves txtInput's program to the shortcut list. When quoted arguments were typed, the user
    ''' chooses to save them (Yes), drop them (No) or cancel.
    ''' </summary>
    Private Sub lnkAddShortcut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkAddShortcut.Click
        Dim bSucceeded As Boolean
        Dim filInfo As System.IO.FileInfo = Nothing
        Dim fExe, sArgString As String
        Dim dres As DialogResult
        sArgString = ""
        fExe = ""
        Try
            If Me.txtInput.Text.Length = 0 Then
                WriteStatus(LOCAL.Text("PRGLAUNCH_NOPRG", "No program selected"), True)
                Exit Sub
            End If
            ' The name GetFileByText produced is added even when the file was not found, because
            ' bSucceeded is overwritten by the AddShortcut result.
            bSucceeded = GetFileByText(Me.txtInput.Text, filInfo, sArgString, fExe)
            If sArgString.Length = 0 Then
                bSucceeded = AddShortcut(fExe, Me.ListView1, Nothing)
            Else
                ' Cancel saves nothing, No saves the program without arguments, and Yes saves it
                ' with them.
                dres = MessageBox.Show(LOCAL.Text("PRGLAUNCH_DLG_SAVEARGS_Q", "Would you like to save given arguments also?") + vbNewLine + LOCAL.Text("PRGLAUNCH_DLG_ARGS", "Arguments:") + " " + sArgString, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If dres = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
                If dres = Windows.Forms.DialogResult.No Then
                    bSucceeded = AddShortcut(fExe, Me.ListView1, Nothing)
                End If
                If dres = Windows.Forms.DialogResult.Yes Then
                    bSucceeded = AddShortcut(fExe, Me.ListView1, sArgString)
                End If
            End If

            If bSucceeded Then
                WriteStatus(LOCAL.Text("PRGLAUNCH_ADDICON_DONE", "Shortcut adding done"))
                APPLOG.WriteLine("Adding shortcut done")
            Else
                WriteStatus(LOCAL.Text("PRGLAUNCH_ADDICON_FAILED", "Adding shortcut failed"), True)
                APPLOG.WriteLine("Adding shortcut failed")
            End If


        Catch ex As Exception
            WriteStatus(LOCAL.Text("PRGLAUNCH_ADDICON_FAILED", "Adding shortcut failed"), True)
            LogException(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Switches txtInput between the full path and the short name of the last browsed file; with no
    ''' browse yet, the text is left alone.
    ''' </summary>
    Private Sub chkAddPath_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAddPath.CheckedChanged
        If Me.chkAddPath.Checked Then
            If Me.m_sFileFullName.Length > 0 Then Me.txtInput.Text = Me.m_sFileFullName
        Else
            If Me.m_sFileName.Length > 0 Then Me.txtInput.Text = Me.m_sFileName
        End If
    End Sub

    ''' <summary>
    ''' Selects all text on focus; the mouse click that gave focus would clear that selection, so
    ''' txtInput_Click selects it again once.
    ''' </summary>
    Private Sub txtInput_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInput.GotFocus
        Me.txtInput.SelectionStart = 0
        Me.txtInput.SelectionLength = Me.txtInput.Text.Length
        m_bGotFocus = True
    End Sub

    ''' <summary>
    ''' Only the click that brought focus re-selects everything; later clicks place the caret as
    ''' usual.
    ''' </summary>
    Private Sub txtInput_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInput.Click
        If m_bGotFocus Then
            Me.txtInput.SelectionStart = 0
            Me.txtInput.SelectionLength = Me.txtInput.Text.Length
            m_bGotFocus = False
        End If
    End Sub

    ''' <summary>
    ''' Resets the flag so a later click without a fresh focus does not select everything.
    ''' </summary>
    Private Sub txtInput_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInput.LostFocus
        m_bGotFocus = False
    End Sub

End Class
