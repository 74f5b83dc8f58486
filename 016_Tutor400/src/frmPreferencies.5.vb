' Builds the whole preferences dialog at load time. It styles the tab buttons, lays out every page
' by stacking controls top to bottom, and fills each control from APPMODEL, APPSETTINGS, the
' current user's registry values and license checks. The Login, Settings, System and Live Stream
' pages copy pnlTutor's location and size, so all pages share one rectangle. Each collapsible
' Settings section stores its expanded height in its panel's Tag and registers its header label in
' ExpandControls before UpdatePanelHeight runs for it, and UpdateSettingPanels runs once all
' sections are done. Order matters throughout: most positions are computed from controls placed
' earlier, and anchors, MinimumSize and m_bFormLoaded are set only at the very end.
Option Explicit On

Imports System.Runtime.InteropServices
Imports GUICommon.GUICommon
Imports GUICommon.BaseMergableDialog
Imports System.ComponentModel
Imports GUICommon.LOCALCOMMON
Imports GUICommon.LicHelperCommon
Imports GUICommon.Friend_Declares
Imports GUICommon.WindowsOS
Imports System.IO
Imports System.Configuration.Install
Imports System.Threading
Imports BrandPridelio.TutorCommon
Imports GUICommon.DialogBrand
Imports TTSSettings.TTSSettingsCommon
Imports BrandPridelio.TutorCommon.Constant
Imports Tutor400.SettingsManager
Imports Tutor400.FileCollectionManager
Imports Pridelio.Speech

Partial Public Class frmPreferencies
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once, when the form first loads. Almost every Top or Left below is computed from a
    ''' control that was positioned just before it, so moving a block changes the layout of
    ''' everything after it. Some panels, such as pnlAutoscan, pnlTutorThumbnail, pnlMonitorLine and
    ''' pnlLogs, keep their designer sizes, because only certain heights are computed here.
    ''' </summary>
    Private Sub frmPreferencies_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The form takes the brand background colour, and pnlBottom copies that same colour near
        ' the end. The page panels instead use BRAND.APPBG_COLOR through pnlTutor, which every
        ' later panel and header copies.
        Me.BackColor = BRAND.CurrentBrand.BackGroundColor

        Me.Icon = APPVIEW.Icon

        ' CultureChanged is called here, before any layout, and again near the end of the handler,
        ' after every control has its final place and starting value.
        CultureChanged()

        ' Keeps the class directory as it was when the dialog opened. Edits made later through the
        ' class directory link do not change this copy.
        m_sOrgClassDir = APPMODEL.TutorPreference.ClassDirectory

        'Tutor settings goes first.
        With btnTutor
            ' Each tab button is added to the form's Controls and given the same tab image list,
            ' rounded corners and top and bottom borders. The RadioButton click behaviour makes
            ' the five tabs act as one exclusive group. Only btnTutor gets an explicit location
            ' here, at (GAP_X, GAP_X).
            Controls.Add(btnTutor)
            .Parent = Me
            .ButtonImageList = BRAND.ilstTabButton
            .ButtonCornerStyle = CmdButton.CmdButton.ButtonCornersRoundingStyle.Both
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.RadioButton
            .ButtonBorderBottom = True
            .ButtonBorderTop = True
            .Location = New System.Drawing.Point(GAP_X, GAP_X)
            ' btnTutor starts in the Selected state and btnLogin is set to Normal explicitly. The
            ' remaining tabs keep whatever state they were created with.
            .ButtonState = CmdButton.CmdButton.ButtonStateType.Selected
            .ButtonAutoWidth = False
            .Name = "btnTutor"
        End With

        With btnLogin
            Controls.Add(btnLogin)
            .Parent = Me
            .ButtonImageList = BRAND.ilstTabButton
            .ButtonCornerStyle = CmdButton.CmdButton.ButtonCornersRoundingStyle.Both
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.RadioButton
            .ButtonBorderBottom = True
            .ButtonBorderTop = True
            .ButtonState = CmdButton.CmdButton.ButtonStateType.Normal
            .ButtonAutoWidth = False
            .Name = "btnLogin"
        End With

        With btnSettings
            Controls.Add(btnSettings)

            .Parent = Me
            .ButtonImageList = BRAND.ilstTabButton
            .ButtonCornerStyle = CmdButton.CmdButton.ButtonCornersRoundingStyle.Both
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.RadioButton
            .ButtonBorderBottom = True
            .ButtonBorderTop = True
            .ButtonAutoWidth = False
            .Name = "btnSettings"
        End With

        With btnSystem
            Controls.Add(btnSystem)

            .Parent = Me
            .ButtonImageList = BRAND.ilstTabButton
            .ButtonCornerStyle = CmdButton.CmdButton.ButtonCornersRoundingStyle.Both
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.RadioButton
            .ButtonBorderBottom = True
            .ButtonBorderTop = True
            .ButtonAutoWidth = False
            .Name = "btnSystem"
        End With

        With btnLiveStream
            Controls.Add(btnLiveStream)

            .Parent = Me
            .ButtonImageList = BRAND.ilstTabButton
            .ButtonCornerStyle = CmdButton.CmdButton.ButtonCornersRoundingStyle.Both
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.RadioButton
            .ButtonBorderBottom = True
            .ButtonBorderTop = True
            .ButtonAutoWidth = False
            .Name = "btnLiveStream"
            ' The Live Stream tab is the only one whose visibility depends on a setting. It is
            ' shown only when video streaming is enabled in the application model.
            .Visible = APPMODEL.VideoStreamingEnabled
        End With

        ' pnlTutor starts just under the tab row and overlaps the tabs' bottom edge: by 2 pixels
        ' on Vista or later, otherwise by 1. For example, with GAP_X = 10 and a 25-pixel tab, the
        ' panel top is 33 on Vista and 34 on older systems.
        If APPMODEL.OSVersion >= BrandPridelio.TutorCommon.WinOSVersion.Vista Then
            pnlTutor.Location = New System.Drawing.Point(GAP_X, btnTutor.Top + btnTutor.Height - 2)
        Else
            pnlTutor.Location = New System.Drawing.Point(GAP_X, btnTutor.Top + btnTutor.Height - 1)
        End If

        pnlTutor.BackColor = BRAND.APPBG_COLOR
        ' The fixed width of 540 spreads through the dialog. The other page panels copy
        ' pnlTutor.Size, pnlBottom is sized from pnlTutor.Left + pnlTutor.Width + GAP_X, and so is
        ' the form width at the end.
        pnlTutor.Width = 540

        ' pnlTutorInfo and pnlTutorLanguage are docked to the top, so they stack at the top of
        ' pnlTutor in docking order. pnlTutorSettings is not docked; it is placed by hand below
        ' the bottom of the language panel.
        pnlTutorInfo.Dock = DockStyle.Top
        lblTutorInfo.Location = New System.Drawing.Point(13, GAP_X)

        lblTutorName.Location = New System.Drawing.Point(INDENT, lblTutorInfo.Top + lblTutorInfo.Height)
        With lnkTutorNameEdit
            .Top = lblTutorName.Top
            .Text = APPMODEL.TutorPreference.Name
            ' Not binds tighter than And, so this reads (Not AnonymousTutor) And
            ' TutorFileWritable. The name can be edited only by a tutor who is not anonymous and
            ' whose tutor file is writable. The class directory links below use the same rule.
            .Enabled = Not APPMODEL.AnonymousTutor And APPMODEL.TutorFileWritable
        End With

        ' The info panel ends exactly at the bottom of the name label, with no extra margin.
        pnlTutorInfo.Height = lblTutorName.Top + lblTutorName.Height

        'Language 
        pnlTutorLanguage.Dock = DockStyle.Top
        ' The language section is built only for the TUTOR brand. Any other brand sets the panel
        ' height to 0. pnlTutorSettings is positioned from the language panel's Top + Height, so
        ' the folder section then sits directly under the tutor info.
        If BRAND.CurrentBrand.BrandID = BrandPridelio.CurrentBrand.BrandType.TUTOR Then
            lblTutorLanguage.Location = lblTutorInfo.Location
            ' The combo box is half as wide as the language panel. CInt rounds the division: a
            ' 539-pixel panel gives 269.5, which rounds to the even number 270.
            cboLanguages.Size = New System.Drawing.Size(CInt(pnlTutorLanguage.Width / 2), lblTutorLanguage.Height)
            cboLanguages.Location = New System.Drawing.Point(INDENT, CInt(lblTutorLanguage.Top + lblTutorLanguage.Height + 5))
            cboLanguages.Enabled = True
            Try
                ' Everything from reading the language resources to filling and selecting the
                ' combo box is inside the Try. A failure at any step leaves the combo box
                ' disabled, and the rest of the page is still laid out.
                m_slstLanguages = LOCAL.GetLangResources(False)
                If m_slstLanguages.Count > 0 Then
                    cboLanguages.Items.Clear()

                    For Each culInfo As clsCultureInfo In m_slstLanguages.Values
                        ' bShowLanguage starts False for every culture. When the license product
                        ' ID is 93, only the culture IDs "en", "zh-CHS" and "zh-CHT" set it to
                        ' True. Any other product ID shows every culture returned by
                        ' GetLangResources.
                        Dim bShowLanguage As Boolean = False
                        'check license
                        If APPMODEL.License.ProductID = 93 Then
                            If culInfo.CultureID.Equals("en") Then bShowLanguage = True
                            If culInfo.CultureID.Equals("zh-CHS") Then bShowLanguage = True
                            If culInfo.CultureID.Equals("zh-CHT") Then bShowLanguage = True
                        Else
                            bShowLanguage = True
                        End If
                        If bShowLanguage Then
                            cboLanguages.Items.Add(culInfo)
                            ' The index is taken right after the Add, so Count - 1 is the position
                            ' of the item just added. If the current culture is the third item
                            ' shown, m_iOrgLangIndex becomes 2. If no shown culture matches, the
                            ' field keeps whatever value it held before.
                            If LOCAL.CurrentCulture.Equals(culInfo.CultureID) Then
                                m_iOrgLangIndex = (cboLanguages.Items.Count - 1)
                            End If
                        End If
                    Next

                    ' Selecting the stored index makes the current culture the starting choice.
                    ' MaxDropDownItems is set to the item count so the whole list opens without
                    ' scrolling. ComboBox accepts only 1 to 100 for that property, and an
                    ' exception from either assignment is handled by the Catch below.
                    cboLanguages.SelectedIndex = m_iOrgLangIndex
                    cboLanguages.MaxDropDownItems = cboLanguages.Items.Count
                End If
            Catch ex As Exception
                ' The exception is logged and the combo box is disabled, so the user cannot change
                ' the language. The checkbox and label setup that follows still runs.
                LogException(ex)
                cboLanguages.Enabled = False
            End Try
            With chkListLanguage
                .Location = New System.Drawing.Point(cboLanguages.Left, cboLanguages.Top + cboLanguages.Height + 5)
                ' The checkbox runs from its left edge to the right edge of its parent. Its height
                ' is fixed at GAP_X, and chkSaveDefLang copies both the width and the height.
                .Width = .Parent.Width - .Left
                .Height = GAP_X
                .Enabled = True
                .Visible = True
            End With

            With chkSaveDefLang
                ' chkSaveDefLang is added to pnlTutorLanguage directly under chkListLanguage. It
                ' always starts unchecked and disabled; nothing in this handler enables it.
                pnlTutorLanguage.Controls.Add(chkSaveDefLang)
                .Parent = pnlTutorLanguage
                .Location = New System.Drawing.Point(chkListLanguage.Left, chkListLanguage.Top + chkListLanguage.Height)
                .Width = chkListLanguage.Width
                .Height = chkListLanguage.Height
                .Enabled = False
                .Checked = False
                .Visible = True
            End With

            'enables and visible
            cboLanguages.Visible = True
            lblTutorLanguage.Visible = True
            ' The language panel ends at the bottom of chkSaveDefLang, which is the last row in
            ' the section.
            pnlTutorLanguage.Height = chkSaveDefLang.Top + chkSaveDefLang.Height
        Else
            pnlTutorLanguage.Height = 0
        End If

        'Folders
        With pnlTutorSettings
            ' Placing the panel at the language panel's Top + Height covers both cases. When the
            ' language section exists, the folders follow its last row; when its height is 0, they
            ' follow the tutor info panel.
            .Location = New System.Drawing.Point(0, pnlTutorLanguage.Top + pnlTutorLanguage.Height)
            .Width = pnlTutorLanguage.Width
            .BackColor = pnlTutor.BackColor
        End With

        ' lblTutorFolders takes the same coordinates as lblTutorLanguage. Each is positioned
        ' within its own panel, so both headers get the same offset inside their sections.
        lblTutorFolders.Location = lblTutorLanguage.Location

        lnkClassDir.Location = New System.Drawing.Point(INDENT, lblTutorFolders.Top + lblTutorFolders.Height)
        lnkClassDir.Enabled = Not APPMODEL.AnonymousTutor And APPMODEL.TutorFileWritable

        With lnkClassDirEdit
            .Top = lnkClassDir.Top
            ' The class directory edit link shows the path as its Text and also keeps it in Tag.
            ' The other folder edit links below receive only their Tag and Top in this handler.
            .Text = APPMODEL.TutorPreference.ClassDirectory
            .Enabled = Not APPMODEL.AnonymousTutor And APPMODEL.TutorFileWritable
            .Tag = APPMODEL.TutorPreference.ClassDirectory
        End With

        ' Each folder row starts 5 pixels below the previous row's Top + Height. For example, if
        ' lnkClassDir is at Top 30 with Height 17, lnkStudCollPath lands at 52. The edit link on
        ' each row copies the caption link's Top so both sit on one line.
        lnkStudCollPath.Location = New System.Drawing.Point(INDENT, CInt(lnkClassDir.Top + lnkClassDir.Height + 5))
        lnkStudCollPath.Enabled = True
        lnkStudCollPathEdit.Top = lnkStudCollPath.Top
        lnkStudCollPathEdit.Enabled = True
        lnkStudCollPathEdit.Tag = APPMODEL.StudentFilesCollectionPath

        lnkSessionFolder.Location = New System.Drawing.Point(INDENT, CInt(lnkStudCollPath.Top + lnkStudCollPath.Height + 5))
        lnkSessionFolderEdit.Top = lnkSessionFolder.Top
        lnkSessionFolderEdit.Tag = APPMODEL.SessionFilesPath

        lnkMediaFileDir.Location = New System.Drawing.Point(INDENT, CInt(lnkSessionFolder.Top + lnkSessionFolder.Height + 5))
        lnkMediaFileDirEdit.Top = lnkMediaFileDir.Top
        lnkMediaFileDirEdit.Tag = APPMODEL.TutorPreference.MediaFileFolder

        lnkWebFilePath.Location = New System.Drawing.Point(INDENT, CInt(lnkMediaFileDir.Top + lnkMediaFileDir.Height + 5))
        lnkWebFilePathEdit.Top = lnkWebFilePath.Top
        lnkWebFilePathEdit.Tag = APPMODEL.TutorPreference.WebPolicyFileFolder

        lnkAppListPath.Location = New System.Drawing.Point(INDENT, CInt(lnkWebFilePath.Top + lnkWebFilePath.Height + 5))
        lnkAppListPathEdit.Top = lnkAppListPath.Top
        lnkAppListPathEdit.Tag = APPMODEL.TutorPreference.AppListFileFolder

        lnkDocFolder.Location = New System.Drawing.Point(INDENT, CInt(lnkAppListPath.Top + lnkAppListPath.Height + 5))
        lnkDocFolderEdit.Top = lnkDocFolder.Top
        lnkDocFolderEdit.Tag = APPMODEL.TutorPreference.DocumentFolder

        lnkVocabFolder.Location = New System.Drawing.Point(INDENT, CInt(lnkDocFolder.Top + lnkDocFolder.Height + 5))
        lnkVocabFolderEdit.Top = lnkVocabFolder.Top
        lnkVocabFolderEdit.Tag = APPMODEL.TutorPreference.VocabFolder

        lnkExamTestFolder.Location = New Point(INDENT, CInt(lnkVocabFolder.Top + lnkVocabFolder.Height + 5))
        ' The exam test and exam collection rows are shown only when the exam wizard is installed.
        ' Each edit link copies its caption's visibility.
        lnkExamTestFolder.Visible = APPMODEL.ExamWizardInstalled
        lnkExamTestFolderEdit.Top = lnkExamTestFolder.Top
        lnkExamTestFolderEdit.Visible = lnkExamTestFolder.Visible
        lnkExamTestFolderEdit.Tag = APPMODEL.TutorPreference.ExamTestFolder

        lnkExamColFolder.Location = New Point(INDENT, CInt(lnkExamTestFolder.Top + lnkExamTestFolder.Height + 5))
        lnkExamColFolder.Visible = lnkExamTestFolder.Visible
        lnkExamColFolderEdit.Top = lnkExamColFolder.Top
        lnkExamColFolderEdit.Visible = lnkExamColFolder.Visible
        lnkExamColFolderEdit.Tag = APPMODEL.TutorPreference.ExamCollectionFolder

        ' The panel height ends at the last visible row: the exam collection row when the exam
        ' wizard is installed, otherwise the vocabulary row. The two hidden exam rows then take no
        ' space at the bottom.
        If APPMODEL.ExamWizardInstalled Then
            pnlTutorSettings.Height = lnkExamColFolder.Top + lnkExamColFolder.Height
        Else
            pnlTutorSettings.Height = lnkVocabFolder.Top + lnkVocabFolder.Height
        End If

        'Autoscan
        With pnlAutoscan
            ' pnlAutoscan is moved into pnlTutor right under the folder panel. Its width stops 3
            ' pixels short of the parent's right edge, and the thumbnail panel below uses the same
            ' margin.
            .Parent = pnlTutor
            .Left = pnlTutorSettings.Left
            .Top = pnlTutorSettings.Top + pnlTutorSettings.Height
            .Width = pnlAutoscan.Parent.Width - pnlAutoscan.Left - 3
        End With

        With lblAutoScan
            .Location = lblTutorFolders.Location
            .Width = CInt(.Parent.Width / 2)   'Half of the width
            .BackColor = pnlTutor.BackColor
            .Tag = EXPANDED
        End With

        With lnkAutoscanPeriod
            ' The autoscan links are indented and stretch to the right edge of the panel. The
            ' scan-order link gets twice its designer height and ContextMenu1 as its context menu.
            .Location = New Point(INDENT, lblAutoScan.Top + lblAutoScan.Height + 3)
            .Width = .Parent.Width - .Left
            .Enabled = True
        End With

        With lnkAutoscanScanOrder
            .Location = New System.Drawing.Point(INDENT, lnkAutoscanPeriod.Top + lnkAutoscanPeriod.Height)
            .ContextMenu = ContextMenu1
            .Width = .Parent.Width - .Left
            .Height = 2 * .Height
            .Enabled = True
        End With
        ' The autoscan order and interval are copied into fields when the dialog opens. No control
        ' shows them in this handler.
        m_iAutoScanOrder = APPMODEL.TutorPreference.AutoScanOrder
        m_iAutoscanInterval = APPMODEL.TutorPreference.AutoScanInterval

        ' The autoscan panel ends at the bottom of the double-height scan-order link.
        pnlAutoscan.Height = lnkAutoscanScanOrder.Top + lnkAutoscanScanOrder.Height

        'Thumbnail size
        With pnlTutorThumbnail
            .Parent = pnlTutor
            .Left = pnlTutorSettings.Left
            .Top = pnlAutoscan.Top + pnlAutoscan.Height
            .Width = .Parent.Width - .Left - 3
        End With

        With lblTutorThumbnail
            .Location = lblAutoScan.Location
            .Width = CInt(.Parent.Width / 2)   'Half of the width
            .BackColor = pnlTutor.BackColor
        End With

        lblThumbnailMin.Location = New System.Drawing.Point(INDENT, lblTutorThumbnail.Top + lblTutorThumbnail.Height + 5)
        With thumbSlider
            ' The slider sits 2 pixels above the min label. Its range comes from the heights of
            ' the minimum thumbnail size and the classroom-view maximum size. TrackBar throws if
            ' Value falls outside that range, so the stored classroom thumbnail height must lie
            ' between the two limits.
            .Top = lblThumbnailMin.Top - 2
            .Minimum = ThumbNailSizeMin.Height
            .Maximum = ThumbNailSizeMaxInClassroomView.Height
            .Value = APPMODEL.TutorPreference.ThumbNailSizeClassroom.Height
            ' The starting thumbnail height is kept separately from the slider, so the value from
            ' when the dialog opened is still available after the slider moves.
            m_iThumbSize = .Value
            .SmallChange = GAP_Y
        End With

        lblThumbnailMax.Top = lblThumbnailMin.Top

        pnlTutorThumbnail.Height = thumbSlider.Top + thumbSlider.Height

        'Active Folder ...
        With pnlLogin
            ' The Login page copies pnlTutor's location, colour and size. The Settings, System and
            ' Live Stream pages do the same below, so all five pages occupy one rectangle inside
            ' the form.
            .Location = pnlTutor.Location
            .BackColor = pnlTutor.BackColor
            .Size = pnlTutor.Size
        End With

        lblTutorsDirCaption.Location = New System.Drawing.Point(GAP_Y, GAP_X)
        With lblTutorsDirectory
            .Location = New System.Drawing.Point(lblTutorsDirCaption.Left, lblTutorsDirCaption.Top + lblTutorsDirCaption.Height + 5)
            .Text = APPMODEL.TutorConfPath
            ' The directory label stops 110 pixels short of its parent's right edge. That leaves
            ' room for a 75-pixel button placed GAP_Y to the right of the label.
            .Width = .Parent.Width - .Left - 110
        End With

        With btnTutorsDirectory
            ' The button is first added to pnlTutor's Controls, but the Parent assignment that
            ' follows moves it into pnlLogin. pnlLogin is where it ends up. btnServerAddress is
            ' handled the same way.
            pnlTutor.Controls.Add(btnTutorsDirectory)

            .Parent = pnlLogin
            .Size = New Size(75, lblTutorsDirectory.Height)
            .BackColor = System.Drawing.SystemColors.ControlLight
            .Location = New Point(lblTutorsDirectory.Left + lblTutorsDirectory.Width + GAP_Y, lblTutorsDirectory.Top)
            .Enabled = Not APPMODEL.AnonymousTutor
        End With

        With chkLoginRequest
            .Location = New Point(lblTutorsDirectory.Left, lblTutorsDirectory.Top + lblTutorsDirectory.Height + GAP_Y)
            ' Any TutorLoginMode other than 0 checks the box. IIf returns an Object, which is
            ' converted to Boolean on assignment.
            .Checked = IIf(APPSETTINGS.TutorLoginMode = 0, False, True)

            ' ALL TIME CONNECT OPTION IS NOT VALID FOR LICENSE ESL
            .Enabled = APPSETTINGS.WritingPossible _
                       And APPMODEL.License.ProductID <> 96 And APPMODEL.License.ProductID <> 97
        End With

        ' The server caption sits GAP_X below the login checkbox. lblServer copies the directory
        ' label's width and height, so the two buttons on the right line up with both labels.
        lblServerCaption.Location = New Point(chkLoginRequest.Left, chkLoginRequest.Top + chkLoginRequest.Height + GAP_X)
        With lblServer
            .Location = New Point(lblServerCaption.Left, lblServerCaption.Top + lblServerCaption.Height)
            .Width = lblTutorsDirectory.Width
            .Height = lblTutorsDirectory.Height
            .TextAlign = ContentAlignment.MiddleLeft
        End With
        ' UpdateServerAddress is called only after lblServer has its location, size and alignment,
        ' so whatever it assigns goes into the finished label.
        UpdateServerAddress()

        With btnServerAddress
            pnlTutor.Controls.Add(btnServerAddress)

            .Parent = pnlLogin
            .Size = New Size(75, lblTutorsDirectory.Height)
            .BackColor = System.Drawing.SystemColors.ControlLight
            .Location = New Point(btnTutorsDirectory.Left, lblServer.Top)
            ' The directory button and the server address button are disabled for an anonymous
            ' tutor. On Vista or later, the server address button also gets the shield icon drawn
            ' by VS.AddShieldToButton.
            .Enabled = Not APPMODEL.AnonymousTutor
        End With

        If APPMODEL.OSVersion >= BrandPridelio.TutorCommon.WinOSVersion.Vista Then VS.AddShieldToButton(btnServerAddress)

        'Student Name Selection

        With gbStudName
            ' The group box sits GAP_X below the server label. Its width is the parent width minus
            ' twice its left offset, which leaves equal margins on both sides.
            .Location = New Point(lblServer.Left, lblServer.Top + lblServer.Height + GAP_X)
            .Width = .Parent.Width - (.Left * 2)
            .Enabled = True
        End With

        With rbStudnameExisting
            ' The first radio button starts 22 pixels down inside the group box. Each later one
            ' sits 2 pixels below the previous one.
            .Location = New Point(GAP_Y, 22)
            .Width = .Parent.Width - GAP_X
            ' Each radio button is checked only when the stored student-name choice equals the
            ' enum value kept in its Tag. A value matching none of the six leaves all of them
            ' unchecked.
            .Checked = APPMODEL.StudentNameSelection.Equals(StudentNameSelectionType.EXISTING)
            .Tag = StudentNameSelectionType.EXISTING
        End With

        With rbStudNameUser
            .Location = New Point(rbStudnameExisting.Left, rbStudnameExisting.Top + rbStudnameExisting.Height + 2)
            .Width = rbStudnameExisting.Width
            .Checked = APPMODEL.StudentNameSelection.Equals(StudentNameSelectionType.USER)
            .Tag = StudentNameSelectionType.USER
        End With

        With rbStudNamePC
            .Location = New Point(rbStudNameUser.Left, rbStudNameUser.Top + rbStudNameUser.Height + 2)
            .Width = rbStudNameUser.Width
            .Checked = APPMODEL.StudentNameSelection.Equals(StudentNameSelectionType.PC)
            .Tag = StudentNameSelectionType.PC
        End With

        With rbStudNameIP
            .Location = New Point(rbStudNamePC.Left, rbStudNamePC.Top + rbStudNamePC.Height + 2)
            .Width = rbStudNamePC.Width

            .Checked = APPMODEL.StudentNameSelection.Equals(StudentNameSelectionType.IP)
            .Tag = StudentNameSelectionType.IP
        End With

        With rbStudNameLDAP
            .Location = New Point(rbStudNameIP.Left, rbStudNameIP.Top + rbStudNameIP.Height + 2)
            .Width = rbStudNameIP.Width

            .Checked = APPMODEL.StudentNameSelection.Equals(StudentNameSelectionType.LDAP)
            .Tag = StudentNameSelectionType.LDAP
        End With

        With rbStudNameAsk
            .Location = New Point(rbStudNameLDAP.Left, rbStudNameLDAP.Top + rbStudNameLDAP.Height + 2)
            .Width = rbStudNameLDAP.Width

            .Checked = APPMODEL.StudentNameSelection.Equals(StudentNameSelectionType.ASK)
            .Tag = StudentNameSelectionType.ASK
        End With

        ' The group box height is the bottom of the last radio button plus GAP_X of padding.
        gbStudName.Height = rbStudNameAsk.Top + rbStudNameAsk.Height + GAP_X

        'Student Identification Selection

        With gbStudIdentification
            .Location = New Point(gbStudName.Left, gbStudName.Top + gbStudName.Height + GAP_X)
            .Width = .Parent.Width - (.Left * 2)
            .Enabled = True
        End With

        With rbPCname
            .Location = New Point(GAP_Y, 22)
            .Width = .Parent.Width - GAP_X
            ' The identification radio buttons are tagged by value, not by their names: rbPCname
            ' carries LOGIN_USER and rbLoginName carries REGISTERED_USER. Each one's checked state
            ' comes from the matching enum.
            .Checked = APPMODEL.StudentIdentificationSelection.Equals(StudentIdentificationSelectionType.LOGIN_USER)
            .Tag = StudentIdentificationSelectionType.LOGIN_USER
        End With

        With rbLoginName
            .Location = New Point(rbPCname.Left, rbPCname.Top + rbPCname.Height + 2)
            .Width = rbPCname.Width
            .Checked = APPMODEL.StudentIdentificationSelection.Equals(StudentIdentificationSelectionType.REGISTERED_USER)
            .Tag = StudentIdentificationSelectionType.REGISTERED_USER
        End With

        gbStudIdentification.Height = rbLoginName.Top + rbLoginName.Height + GAP_X

        'Settings
        With pnlSettings
            .Location = pnlTutor.Location
            .BackColor = pnlTutor.BackColor
            .Size = pnlTutor.Size
        End With

        With pnlExpandCollapse
            ' A 25-pixel bar at the top of the Settings page holds the expand-all and collapse-all
            ' pictures. pnlActivity starts directly under it.
            .Location = New Point(0, 0)
            .Width = pnlExpandCollapse.Parent.Width - pnlExpandCollapse.Left - 3
            .BackColor = pnlTutor.BackColor
            .Height = 25
        End With

        picExpandAll.Location = New Point(GAP_Y, 4)
        ' The image indexes are written as differences: 2 - 2 picks image 0 for expand-all, and 4
        ' - 2 picks image 2 for collapse-all.
        picExpandAll.Image = BRAND.ilstExpandCollapse.Images.Item(2 - 2)

        picCollapseAll.Location = New Point(picExpandAll.Left + picExpandAll.Width + 3, picExpandAll.Top)
        picCollapseAll.Image = BRAND.ilstExpandCollapse.Images.Item(4 - 2)

        pnlActivity.Location = New Point(0, pnlExpandCollapse.Top + pnlExpandCollapse.Height)
        pnlActivity.Width = pnlActivity.Parent.Width - pnlActivity.Left - 3

        With lblActivity
            .Location = New System.Drawing.Point(5, GAP_Y)
            .Width = CInt(.Parent.Width / 2)   'Half of the width
            .BackColor = pnlTutor.BackColor
            .Tag = EXPANDED
            .Cursor = Cursors.Hand
            ' Each section header starts with the EXPANDED tag and a hand cursor, and is added to
            ' ExpandControls. The Audio, Folders, Internet, Screen Transfer, Thumbnail, TTS and
            ' WLAN headers below follow the same pattern. lblView is not registered.
            ExpandControls.Add(lblActivity)
        End With

        With chkTutoringMinimized
            .Location = New Point(INDENT, lblActivity.Bottom + 3)
            .Width = .Parent.Width - .Left
            ' Each flag test ANDs ViewInfo with one ViewFlag bit and compares the result to that
            ' bit, so a box is checked only when the bit is set. This box is checked when the
            ' Not_Minimized bit is set.
            .Checked = ((APPMODEL.ViewInfo And ViewFlag.Not_Minimized) = ViewFlag.Not_Minimized)
            .Enabled = True
        End With

        ' The "select activities" label leaves a gap twice the checkbox height below
        ' chkTutoringMinimized. Each activity checkbox after it starts 3 pixels below the Bottom
        ' of the one before.
        lblSelectActivities.Location = New Point(INDENT, chkTutoringMinimized.Top + chkTutoringMinimized.Height * 2 + 3)
        ' Every activity checkbox starts visible and enabled, with its state taken from its
        ' ViewInfo bit. The license checks after the list may then clear and disable some of them.
        With chkViewAPExam
            .Location = New Point(INDENT, lblSelectActivities.Bottom + 3)
            .Width = .Parent.Width - .Left
            .Checked = ((APPMODEL.ViewInfo And ViewFlag.ViewAPExamActivity) = ViewFlag.ViewAPExamActivity)
            .Visible = True
            .Enabled = True
        End With

        With chkTEM4
            .Location = New Point(INDENT, chkViewAPExam.Bottom + 3)
            .Width = .Parent.Width - .Left
            .Checked = ((APPMODEL.ViewInfo And ViewFlag.ViewTEM4Activity) = ViewFlag.ViewTEM4Activity)
            .Visible = True
            .Enabled = True
        End With

        With chkTEM8
            .Location = New Point(INDENT, chkTEM4.Bottom + 3)
            .Width = .Parent.Width - .Left
            .Checked = ((APPMODEL.ViewInfo And ViewFlag.ViewTEM8Activity) = ViewFlag.ViewTEM8Activity)
            .Visible = True
            .Enabled = True
        End With

        With chkContentExercise
            .Location = New Point(INDENT, chkTEM8.Bottom + 3)
            .Width = .Parent.Width - .Left
            .Checked = ((APPMODEL.ViewInfo And ViewFlag.ViewContentExerciseActivity) = ViewFlag.ViewContentExerciseActivity)
            .Visible = True
            .Enabled = True
        End With

        With chkDiscussion
            .Location = New Point(INDENT, chkContentExercise.Bottom + 3)
            .Width = .Parent.Width - .Left
            .Checked = ((APPMODEL.ViewInfo And ViewFlag.ViewDiscussionActivity) = ViewFlag.ViewDiscussionActivity)
            .Visible = True
            .Enabled = True
        End With

        With chkExamActivity
            .Location = New Point(INDENT, chkDiscussion.Bottom + 3)
            .Width = .Parent.Width - .Left
            .Checked = ((APPMODEL.ViewInfo And ViewFlag.ViewExamActivity) = ViewFlag.ViewExamActivity)
            .Visible = True
            .Enabled = True
        End With

        With chkListeningComprehension
            .Location = New Point(INDENT, chkExamActivity.Bottom + 3)
            .Width = .Parent.Width - .Left
            .Checked = ((APPMODEL.ViewInfo And ViewFlag.ViewListeningComprehensionActivity) = ViewFlag.ViewListeningComprehensionActivity)
            .Visible = True
            .Enabled = True
        End With

        With chkModelImitation
            .Location = New Point(INDENT, chkListeningComprehension.Bottom + 3)
            .Width = .Parent.Width - .Left
            .Checked = ((APPMODEL.ViewInfo And ViewFlag.ViewModelImitationActivity) = ViewFlag.ViewModelImitationActivity)
            .Visible = True
            .Enabled = True
        End With

        With chkPronunciationActivity
            .Location = New Point(INDENT, chkModelImitation.Bottom + 3)
            .Width = .Parent.Width - .Left
            .Checked = ((APPMODEL.ViewInfo And ViewFlag.ViewPronunciationActivity) = ViewFlag.ViewPronunciationActivity)
            .Visible = True
            .Enabled = True
        End With

        With chkReadingPractice
            .Location = New Point(INDENT, chkPronunciationActivity.Bottom + 3)
            .Width = .Parent.Width - .Left
            .Checked = ((APPMODEL.ViewInfo And ViewFlag.ViewReadingPracticeActivity) = ViewFlag.ViewReadingPracticeActivity)
            .Visible = True
            .Enabled = True
        End With

        With chkRoundTable
            .Location = New Point(INDENT, chkReadingPractice.Bottom + 3)
            .Width = .Parent.Width - .Left
            .Checked = ((APPMODEL.ViewInfo And ViewFlag.ViewRoundTableActivity) = ViewFlag.ViewRoundTableActivity)
            .Visible = True
            .Enabled = True
        End With

        With chkTelephone
            .Location = New Point(INDENT, chkRoundTable.Bottom + 3)
            .Width = .Parent.Width - .Left
            .Checked = ((APPMODEL.ViewInfo And ViewFlag.ViewTelephoneActivity) = ViewFlag.ViewTelephoneActivity)
            .Visible = True
            .Enabled = True
        End With

        With chkTutoring
            .Location = New Point(INDENT, chkTelephone.Bottom + 3)
            .Width = .Parent.Width - .Left
            .Checked = ((APPMODEL.ViewInfo And ViewFlag.ViewTutoringActivity) = ViewFlag.ViewTutoringActivity)
            .Visible = True
            .Enabled = True
        End With

        With chkVocabularyTest
            .Location = New Point(INDENT, chkTutoring.Bottom + 3)
            .Width = .Parent.Width - .Left
            .Checked = ((APPMODEL.ViewInfo And ViewFlag.ViewVocabularyTestActivity) = ViewFlag.ViewVocabularyTestActivity)
            .Visible = True
            .Enabled = True
        End With

        With chkInterpretingSTSActivity
            .Location = New Point(INDENT, chkVocabularyTest.Bottom + 3)
            .Width = .Parent.Width - .Left
            .Checked = ((APPMODEL.ViewInfo And ViewFlag.ViewInterpretingSTSActivity) = ViewFlag.ViewInterpretingSTSActivity)
            .Visible = True
            .Enabled = True
        End With

        With chkVideoPairing
            ' chkVideoPairing is placed from Top + Height, which equals the Bottom used by the
            ' other rows, so its spacing matches.
            .Location = New Point(INDENT, chkInterpretingSTSActivity.Top + chkInterpretingSTSActivity.Height + 3)
            .Width = .Parent.Width - .Left
            .Checked = ((APPMODEL.ViewInfo And ViewFlag.ViewVideoPairingActivity) = ViewFlag.ViewVideoPairingActivity)
            .Visible = True
            .Enabled = True
        End With

        ' The pronunciation, exam and interpreting checks apply under every product ID. Each
        ' unchecks and disables its box when the feature is not available.
        If APPMODEL.PronounceAvailable = False Then

            chkPronunciationActivity.Enabled = False
            chkPronunciationActivity.Checked = False

        End If

        If (APPMODEL.ExamWizardInstalled) = False Then
            chkExamActivity.Enabled = False
            chkExamActivity.Checked = False
        End If

        If APPMODEL.InterpretingSTSLicenseAvailable = False Then
            chkInterpretingSTSActivity.Checked = False
            chkInterpretingSTSActivity.Enabled = False
        End If

        ' When the product ID is 92, none of this block runs, and the remaining activities keep
        ' their ViewInfo state. For ID 91, TEM4 and TEM8 are cleared and the other activities
        ' depend on their own license flags. For any other ID, the inner block also clears the
        ' rest of the activities.
        If APPMODEL.License.ProductID.Equals(92) = False Then

            chkTEM4.Checked = False
            chkTEM4.Enabled = False

            chkTEM8.Checked = False
            chkTEM8.Enabled = False

            If APPMODEL.APTestLicenseAvailable = False Then
                chkViewAPExam.Checked = False
                chkViewAPExam.Enabled = False
            End If

            If APPMODEL.VideoPairingAvailable = False Then
                chkVideoPairing.Checked = False
                chkVideoPairing.Enabled = False
            End If

            If APPMODEL.ContentExerciseAvailable = False Then
                chkContentExercise.Checked = False
                chkContentExercise.Enabled = False
            End If

            If APPMODEL.ListeningComprehensionLicenseAvailable = False Then
                chkListeningComprehension.Checked = False
                chkListeningComprehension.Enabled = False
            End If

            If APPMODEL.ModelImitationLicenseAvailable = False Then
                chkModelImitation.Checked = False
                chkModelImitation.Enabled = False
            End If


            If APPMODEL.ReadingPracticeLicenseAvailable = False Then
                chkReadingPractice.Checked = False
                chkReadingPractice.Enabled = False
            End If

            If APPMODEL.RoundTableDiscussionLicenseAvailable = False Then
                chkRoundTable.Checked = False
                chkRoundTable.Enabled = False
            End If


            If APPMODEL.TelephoneAvailable = False Then
                chkTelephone.Checked = False
                chkTelephone.Enabled = False
            End If

            If APPMODEL.VocabLicenseAvailable = False Then
                chkVocabularyTest.Checked = False
                chkVocabularyTest.Enabled = False
            End If

            ' Under a product ID other than 91 or 92, this clears and disables every activity it
            ' lists, whatever their license flags say, including Discussion. After it, only
            ' Tutoring, Exam and the minimized checkbox can still be enabled.
            If Not APPMODEL.License.ProductID.Equals(91) Then

                chkViewAPExam.Checked = False
                chkViewAPExam.Enabled = False

                chkVideoPairing.Checked = False
                chkVideoPairing.Enabled = False

                chkContentExercise.Checked = False
                chkContentExercise.Enabled = False

                chkDiscussion.Checked = False
                chkDiscussion.Enabled = False

                chkListeningComprehension.Checked = False
                chkListeningComprehension.Enabled = False

                chkModelImitation.Checked = False
                chkModelImitation.Enabled = False

                chkPronunciationActivity.Enabled = False
                chkPronunciationActivity.Checked = False

                chkReadingPractice.Checked = False
                chkReadingPractice.Enabled = False

                chkRoundTable.Checked = False
                chkRoundTable.Enabled = False

                chkTelephone.Checked = False
                chkTelephone.Enabled = False

                chkVocabularyTest.Checked = False
                chkVocabularyTest.Enabled = False

                chkInterpretingSTSActivity.Checked = False
                chkInterpretingSTSActivity.Enabled = False

            End If

        End If

        ' The Tag records the expanded height of the activity section: the bottom of its last
        ' checkbox plus 5 pixels. It is assigned before UpdatePanelHeight is called with the
        ' section's header.
        pnlActivity.Tag = chkVideoPairing.Top + chkVideoPairing.Height + 5

        UpdatePanelHeight(lblActivity)

        'Monitor Input Line
        m_iMonitorInputLine = RegCURRENTUSER.MonitorInputLine

        pnlAudio.Width = pnlActivity.Width

        With lblAudio
            .Location = New Point(5, GAP_Y)
            .Width = lblActivity.Width
            .BackColor = pnlTutor.BackColor
            .Tag = EXPANDED
            .Cursor = Cursors.Hand
            ExpandControls.Add(lblAudio)
        End With

        ' iHeight tracks the running vertical position in the audio section. Both Boolean flags
        ' start False, so an application mode not listed in the Select Case shows no disable-audio
        ' box and does not hide the panel.
        Dim iHeight As Integer
        Dim bShowDisableAudio As Boolean
        Dim bHidePanelAudio As Boolean

        'Disable audio configuration for Skinny and DLITech mode.
        Select Case APPMODEL.ApplicationMode
            ' In tutor or speaker mode, the disable-audio box is offered only for product IDs 90,
            ' 91, 96 and 97. Skinny and DLI-Tech modes never show it and hide the whole audio
            ' panel further down.
            Case BRAND.APPMODE_TUTOR, BRAND.APPMODE_SPEAKER
                bShowDisableAudio = APPMODEL.License.ProductID.Equals(90) _
                                    Or APPMODEL.License.ProductID.Equals(91) _
                                    Or APPMODEL.License.ProductID.Equals(96) _
                                    Or APPMODEL.License.ProductID.Equals(97)
            Case BRAND.APPMODE_SKINNY, BRAND.APPMODE_DLI_TECH
                bShowDisableAudio = False
                bHidePanelAudio = True
        End Select

        ' When the checkbox is shown, the next row starts 3 pixels below it. Otherwise the next
        ' row starts right under the audio header, so no empty space is left.
        If bShowDisableAudio Then

            With chkDisableAudios
                .Location = New Point(INDENT, lblAudio.Top + lblAudio.Height + 3)
                .Width = .Parent.Width - .Left
                .Checked = APPMODEL.AudioMode = AudioModeType.DISABLED
                .Visible = True
                iHeight = .Top + .Height + 3
            End With
        Else
            iHeight = lblAudio.Top + lblAudio.Height + 3


        End If

        With chkMediaFileTransferMode
            .Location = New Point(INDENT, iHeight)
            .Width = .Parent.Width - .Left
            ' The transfer-mode box and the monitor-line radio buttons read
            ' chkDisableAudios.Checked even when that box was not shown. In that case they use
            ' whatever state it was created with.
            .Enabled = Not chkDisableAudios.Checked
            .Checked = APPMODEL.StreamTutorMediaFile
        End With

        ' Monitor input line
        pnlMonitorLine.Location = New Point(INDENT, chkMediaFileTransferMode.Bottom + 16)
        With lblMonitorLine
            .Width = .Parent.Width - .Left
        End With

        With rbStereoMix
            .Width = .Parent.Width - .Left
            ' m_iMonitorInputLine comes from the current user's registry values. Each radio button
            ' is checked only on an exact match, so any other stored value leaves both unchecked.
            .Checked = (m_iMonitorInputLine = CInt(MonitorInputLineType.STEREOMIX))
            .Enabled = Not chkDisableAudios.Checked
        End With

        With rbMicroPhone
            .Width = .Parent.Width - .Left
            .Checked = (m_iMonitorInputLine = CInt(MonitorInputLineType.MICROPHONE))
            .Enabled = Not chkDisableAudios.Checked
        End With

        ' VAD
        With chkVADCustomSettingsEnabled
            .Location = New Point(INDENT, pnlMonitorLine.Bottom)
            .Width = .Parent.Width - .Left
            ' The custom VAD checkbox controls the rest of the VAD block. The on/off row appears
            ' only when it is checked, and the sensitivity slider also needs VAD to be on.
            .Checked = APPSETTINGS.VADCustomSettingsEnabled
            .Enabled = True
        End With
        With lblVADEnabled
            .Location = New Point(INDENT, chkVADCustomSettingsEnabled.Top + chkVADCustomSettingsEnabled.Height)
            .Enabled = chkVADCustomSettingsEnabled.Checked
            .AutoSize = True
        End With
        With rbVADOn
            ' rbVADOn is placed GAP_X to the right of lblVADEnabled's Right edge. The label was
            ' switched to AutoSize just before, so its Right reflects the text width.
            .Location = New Point(lblVADEnabled.Right + GAP_X, lblVADEnabled.Top)

            If APPSETTINGS.VADEnabled = True Then
                .Checked = True
            Else
                .Checked = False
            End If

            .Enabled = chkVADCustomSettingsEnabled.Checked
            .AutoSize = True
        End With

        With rbVADOff
            .Location = New Point(rbVADOn.Right + GAP_Y, lblVADEnabled.Top)

            If APPSETTINGS.VADEnabled = False Then
                .Checked = True
            Else
                .Checked = False
            End If

            .Enabled = chkVADCustomSettingsEnabled.Checked
            .AutoSize = True
        End With
        With lblVADSensitivity
            .Location = New Point(46, lblVADEnabled.Top + lblVADEnabled.Height)
            .Width = .Parent.Width - .Left
            .Enabled = chkVADCustomSettingsEnabled.Checked And rbVADOn.Checked
        End With

        With tbVADSensitivity
            .Location = New Point(46, lblVADSensitivity.Top + lblVADSensitivity.Height)
            .Width = 200
            .Enabled = chkVADCustomSettingsEnabled.Checked And rbVADOn.Checked
            ' The slider range is -100 to -20. Maximum is set first; because -20 is below the
            ' default Minimum of 0, TrackBar lowers Minimum to -20, and the next line then sets it
            ' to -100. The stored VADSensitivity must fall in that range, or assigning Value
            ' throws.
            .Maximum = -20
            .Minimum = -100
            .TickFrequency = GAP_Y
            .Value = APPSETTINGS.VADSensitivity
        End With
        ' Final visibility and enabled state: the VAD label and both radio buttons follow the
        ' custom-settings box alone. The sensitivity label and slider need both that box and
        ' rbVADOn to be checked.
        lblVADEnabled.Visible = chkVADCustomSettingsEnabled.Checked
        rbVADOff.Visible = chkVADCustomSettingsEnabled.Checked
        rbVADOn.Visible = chkVADCustomSettingsEnabled.Checked
        tbVADSensitivity.Visible = chkVADCustomSettingsEnabled.Checked And rbVADOn.Checked
        lblVADSensitivity.Visible = chkVADCustomSettingsEnabled.Checked And rbVADOn.Checked

        lblVADEnabled.Enabled = chkVADCustomSettingsEnabled.Checked
        rbVADOff.Enabled = chkVADCustomSettingsEnabled.Checked
        rbVADOn.Enabled = chkVADCustomSettingsEnabled.Checked
        tbVADSensitivity.Enabled = chkVADCustomSettingsEnabled.Checked And rbVADOn.Checked
        lblVADSensitivity.Enabled = chkVADCustomSettingsEnabled.Checked And rbVADOn.Checked

        ' With custom VAD on, the tutor player row goes 5 pixels below the sensitivity slider.
        ' Otherwise only its Y changes, to 5 pixels below the custom-settings box, and its
        ' designer X is kept.
        If chkVADCustomSettingsEnabled.Checked Then
            lnkTutorPlayer.Location = New Point(INDENT, tbVADSensitivity.Top + tbVADSensitivity.Height + 5)
            lnkTutorPlayerEdit.Top = lnkTutorPlayer.Top
        Else
            lnkTutorPlayer.Location = New Point(lnkTutorPlayer.Location.X, chkVADCustomSettingsEnabled.Bottom + 5)
            lnkTutorPlayerEdit.Location = New Point(lnkTutorPlayerEdit.Location.X, chkVADCustomSettingsEnabled.Bottom + 5)
        End If

        With lnkTutorPlayer
            .Enabled = True
            .Visible = APPMODEL.TutorPlayerInstalled
        End With

        ' TutorPlayer.
        Dim sValue As String = APPMODEL.TutorPlayer
        With lnkTutorPlayerEdit
            .Top = lnkTutorPlayer.Top
            ' An empty player path shows the localized "not defined" text and an empty Tag.
            ' Otherwise both Text and Tag hold the path, so Tag always carries the real value
            ' while Text may only be a placeholder.
            If sValue.Length = 0 Then
                .Text = LOCAL.Text("PREFS_LNK_NOTDEFINED", "Not defined. Click to edit.")
                .Tag = ""
            Else
                .Text = sValue
                .Tag = sValue
            End If
            .Enabled = True
            .Visible = APPMODEL.TutorPlayerInstalled
        End With

        ' In skinny and DLI-Tech modes, the audio panel gets height 0 and UpdatePanelHeight is not
        ' called. In every other mode, the Tag ends at the tutor player row if a player is
        ' installed, otherwise at the VAD slider.
        If bHidePanelAudio Then
            pnlAudio.Height = 0
        Else

            If APPMODEL.TutorPlayerInstalled Then
                pnlAudio.Tag = CInt(lnkTutorPlayer.Bottom + 5)
            Else
                pnlAudio.Tag = CInt(tbVADSensitivity.Bottom + 5)
            End If
            UpdatePanelHeight(lblAudio)
        End If

        'FILE COLLECTIONS
        pnlFolders.Width = pnlActivity.Width

        With lblFolders
            .Location = lblActivity.Location
            .Width = lblActivity.Width
            .BackColor = pnlTutor.BackColor
            .Tag = EXPANDED
            .Cursor = Cursors.Hand
            ExpandControls.Add(lblFolders)
        End With

        lnkStudentUpdatePath.Location = New System.Drawing.Point(INDENT, CInt(lblFolders.Top + lblFolders.Height + 3))
        lnkStudentUpdatePath.Enabled = True
        ' The student update path link and its edit link are made invisible whatever the update
        ' setting is. The edit link still gets its placeholder or path through the same Text and
        ' Tag rule as the tutor player link.
        lnkStudentUpdatePath.Visible = False

        sValue = APPSETTINGS.StudentInstallPath
        With lnkStudUpdPathEdit
            .Top = lnkStudentUpdatePath.Top
            If sValue.Length = 0 Then
                .Text = LOCAL.Text("PREFS_LNK_NOTDEFINED", "Not defined. Click to edit.")
                .Tag = ""

            Else
                .Text = sValue
                .Tag = sValue
            End If
            .Visible = False
        End With

        lnkStudUpdPathEdit.Enabled = True

        ' When updates are disabled, the split-channels box takes over the update link's position.
        ' When they are enabled, it goes one row lower, under the hidden link.
        If APPMODEL.UpdateEnabled = False Then
            lnkStudentUpdatePath.Visible = False
            lnkStudUpdPathEdit.Visible = False
            chkCollectSplitChannels.Location = lnkStudentUpdatePath.Location
        Else
            chkCollectSplitChannels.Location = New Point(lnkStudentUpdatePath.Left, lnkStudentUpdatePath.Top + lnkStudentUpdatePath.Height + 3)
        End If

        With chkCollectSplitChannels
            .Checked = APPMODEL.FileCollectSeparateAsStereo
        End With

        With chkFileLaunchMode
            .Checked = (APPMODEL.FileLaunchMode = CInt(FileLaunchType.LaunchFromSharedFolder))
        End With

        'Disable two options if the option of Always share all files is selected
        With chkFileAlwaysShare
            .Checked = (APPMODEL.AlwaysShare = True)
        End With
        ' Always-share forces the launch-from-shared-folder box on and disables it. That box is
        ' enabled only while always-share is off.
        If chkFileAlwaysShare.Checked = True Then
            chkFileLaunchMode.Checked = True
            chkFileLaunchMode.Enabled = False
        Else
            chkFileLaunchMode.Enabled = True
        End If

        chkFileAlwaysShare.Location = New Point(chkCollectSplitChannels.Left, chkCollectSplitChannels.Top + chkCollectSplitChannels.Height + 3)

        chkFileLaunchMode.Location = New Point(chkFileAlwaysShare.Left, chkFileAlwaysShare.Top + chkFileAlwaysShare.Height + 3)
        With lblDefCollType

            .Location = New Point(chkFileLaunchMode.Left, chkFileLaunchMode.Top + chkFileLaunchMode.Height + 7)
            .Width = .Parent.Width - .Left

        End With

        ' The four collection-type radio buttons sit on one row, 3 pixels apart, starting at X 46.
        ' Each one's Tag holds its FileCollectType value, and it is checked when that value equals
        ' the stored collection type.
        rbMff.Location = New System.Drawing.Point(46, CInt(lblDefCollType.Top + lblDefCollType.Height + 3))
        rbMff.Checked = (APPMODEL.FileCollectType = FileCollectType.CollectAsMff)
        rbMff.Tag = FileCollectType.CollectAsMff

        rbWav.Location = New System.Drawing.Point(rbMff.Left + rbMff.Width + 3, rbMff.Top)
        rbWav.Checked = (APPMODEL.FileCollectType = FileCollectType.CollectAsWav)
        rbWav.Tag = FileCollectType.CollectAsWav

        rbMP3.Location = New System.Drawing.Point(rbWav.Left + rbWav.Width + 3, rbMff.Top)
        rbMP3.Checked = (APPMODEL.FileCollectType = FileCollectType.CollectAsMp3)
        rbMP3.Tag = FileCollectType.CollectAsMp3

        rbVMA.Location = New System.Drawing.Point(rbMP3.Left + rbMP3.Width + 3, rbMff.Top)
        rbVMA.Checked = (APPMODEL.FileCollectType = FileCollectType.CollectAsWma)
        rbVMA.Tag = FileCollectType.CollectAsWma

        'MP3 Option
        If APPMODEL.Mp3LicenseAvailable = False Then
            ' Without an MP3 license, the MP3 choice is disabled but keeps the checked state it
            ' was given above.
            rbMP3.Enabled = False
        End If

        ' The Folders section's expanded height ends 5 pixels below the row of collection-type
        ' radio buttons.
        pnlFolders.Tag = rbMff.Top + rbMff.Height + 5

        UpdatePanelHeight(lblFolders)

        'INTERNET
        pnlInternet.Left = 0
        pnlInternet.Width = pnlActivity.Width

        With lblInternet
            .Location = lblFolders.Location
            .Width = lblActivity.Width
            .BackColor = pnlTutor.BackColor
            .Tag = EXPANDED
            .Cursor = Cursors.Hand
            ExpandControls.Add(lblInternet)
        End With

        With chkInternet
            .Location = New System.Drawing.Point(INDENT, lblInternet.Top + lblInternet.Height + 3)
            ' The Internet section has three rows: the blocking checkbox, the browser link 5
            ' pixels below it, and the block-other-browsers checkbox. The browser list is kept in
            ' the edit link's Tag, and the Tag of pnlInternet ends 5 pixels below the last row.
            .Checked = APPMODEL.InternetBlockingEnabled
            .Width = .Parent.Width - .Left
        End With

        With lnkInternetBrowser
            .Location = New System.Drawing.Point(INDENT, chkInternet.Top + chkInternet.Height + 5)
        End With

        With lnkInternetBrowserEdit
            .Top = lnkInternetBrowser.Top
            .Tag = APPMODEL.InternetBrowsers
            .Enabled = True
        End With

        With chkBlockOtherBrowsers
            .Location = New System.Drawing.Point(INDENT, lnkInternetBrowser.Top + lnkInternetBrowser.Height + 3)
            .Checked = APPMODEL.BlockOtherBrowsers
            .Width = .Parent.Width - .Left
        End With

        pnlInternet.Tag = chkBlockOtherBrowsers.Top + chkBlockOtherBrowsers.Height + 5

        UpdatePanelHeight(lblInternet)

        'SCREEN TRANSFER
        With pnlScreenTransfer
            .Width = pnlActivity.Width
            ' The whole screen-transfer panel is disabled when screen transfer is off.
            ' chkDisableScreenTransfer in the WLAN section shows the inverse of the same setting.
            .Enabled = APPMODEL.ScreenTransferEnabled
        End With

        With lblScreenTransfer
            .Location = lblInternet.Location
            .Width = lblActivity.Width
            .BackColor = pnlTutor.BackColor
            .Tag = EXPANDED
            .Cursor = Cursors.Hand
            ExpandControls.Add(lblScreenTransfer)
        End With

        With chkFullScreen
            .Location = New System.Drawing.Point(INDENT, lblScreenTransfer.Top + lblScreenTransfer.Height + 3)
            .Width = .Parent.Width - .Left
            .Checked = APPMODEL.ScreenTransferFullScreen
            .Enabled = True
        End With

        With chkStayOnTop
            .Location = New System.Drawing.Point(INDENT, chkFullScreen.Top + chkFullScreen.Height)
            .Width = chkFullScreen.Width
            .Checked = APPMODEL.ScreenTransferStayOnTop
            .Enabled = True
        End With

        With chkOnTheAir
            .Location = New System.Drawing.Point(INDENT, chkStayOnTop.Top + chkStayOnTop.Height)
            .Width = chkStayOnTop.Width
            .Checked = APPMODEL.OnTheAirSizeExpanded
            .Enabled = True
        End With

        ' The screen-transfer section ends 5 pixels below its third checkbox. Its three checkboxes
        ' are stacked with no gap between them.
        pnlScreenTransfer.Tag = chkOnTheAir.Top + chkOnTheAir.Height + 5

        UpdatePanelHeight(lblScreenTransfer)

        'THUMBNAIL
        pnlThumbNail.Width = pnlActivity.Width

        With lblThumbNail
            .Location = lblScreenTransfer.Location
            .Width = lblActivity.Width
            .BackColor = pnlTutor.BackColor
            .Tag = EXPANDED
            .Cursor = Cursors.Hand
            ExpandControls.Add(lblThumbNail)
        End With

        ' The bitwise And yields an integer that converts to True only when nonzero. The link is
        ' enabled only when the ThumbnailView bit is set in ThumbNailMode.
        lnkThumbNailInterval.Enabled = APPMODEL.ThumbNailMode And TutorCommon.ThumbNailMode.ThumbnailView
        lnkThumbNailInterval.Location = New Point(INDENT, lblThumbNail.Top + lblThumbNail.Height + 3)

        lnkSnapshotInterval.Location = New Point(INDENT, lnkThumbNailInterval.Top + lnkThumbNailInterval.Height + 3)
        lnkSnapshotInterval.Enabled = True

        ' The thumbnail section's expanded height ends 5 pixels below the snapshot interval link.
        ' The snapshot link is always enabled.
        pnlThumbNail.Tag = lnkSnapshotInterval.Top + lnkSnapshotInterval.Height + 5

        UpdatePanelHeight(lblThumbNail)

        'TTS
        pnlTTS.Width = pnlSettings.Width
        ' Unlike the other sections, the TTS section's expanded height is a fixed 300 pixels
        ' rather than being measured from its last control.
        pnlTTS.Tag = 300

        With lblTTS
            .Location = lblThumbNail.Location
            .Width = lblActivity.Width
            .BackColor = pnlTutor.BackColor
            .Tag = EXPANDED
            .Cursor = Cursors.Hand
            ExpandControls.Add(lblTTS)
        End With

        UpdatePanelHeight(lblTTS)

        ' View
        pnlView.Height = 0
        ' The View section is collapsed to height 0 and its header is hidden with height 0. It is
        ' not added to ExpandControls, and lblWlan later copies lblView's location.
        pnlView.Width = pnlActivity.Width

        With lblView
            .Location = lblTTS.Location
            .Width = lblActivity.Width
            .BackColor = pnlTutor.BackColor
            .Tag = EXPANDED
            .Cursor = Cursors.Hand
            .Height = 0
            .Visible = False
        End With

        ' Select voice
        lblVoices.Size = New Size(CInt(pnlTTS.Width / 2), lblTTS.Height)
        lblVoices.Location = New System.Drawing.Point(INDENT, CInt(lblTTS.Top + lblTTS.Height + 5))
        lblVoices.Text = LOCAL.Text("PREFS_SETTINGS_LBL_VOICE", "Voice for Speech")
        lblVoices.Enabled = APPMODEL.TextToSpeechLicenseAvailable
        lblVoices.Visible = True
        cboVoices.Size = New Size(CInt(pnlTTS.Width / 2), lblTTS.Height)
        cboVoices.Location = New System.Drawing.Point(INDENT, CInt(lblVoices.Top + lblVoices.Height + 5))
        cboVoices.Enabled = APPMODEL.TextToSpeechLicenseAvailable
        cboVoices.Items.Clear()
        ' The voice list is bound through a two-column DataTable. Display holds the voice name
        ' shown in the list, and Value holds the voice Id used for selection.
        Dim tokens As DataTable = New DataTable()
        tokens.Columns.Add("Display")
        tokens.Columns.Add("Value")


        'Get voices from API for combobox
        Dim PridelioTTS As DefaultVoiceProvider = New DefaultVoiceProvider()
        ' One row is added per voice returned by the provider. If none are returned, the table is
        ' empty and the combo box has no choices.
        Dim installedVoices As Voice() = PridelioTTS.GetAvailableVoices()

        For Each voice As Voice In installedVoices
            tokens.Rows.Add(voice.Name, voice.Id)
        Next
        ' The data source is bound first and the display and value members are named next. The
        ' selection that follows is then matched against the Value column.
        cboVoices.DataSource = tokens
        cboVoices.DisplayMember = "Display"
        cboVoices.ValueMember = "Value"

        ' The stored voice Id is matched against the Value column, so the saved voice is selected
        ' by its Id, not by its displayed name.
        cboVoices.SelectedValue = APPSETTINGS.TTSVoice
        cboVoices.Visible = True

        ' Playback rate
        lblPlaybackRate.Size = New Size(CInt(pnlTTS.Width / 2), lblTTS.Height)
        lblPlaybackRate.Location = New System.Drawing.Point(INDENT, CInt(cboVoices.Top + cboVoices.Height + 5))
        lblPlaybackRate.Text = LOCAL.Text("PREFS_SETTINGS_LBL_SPEECHRATE", "Speech rate")
        lblPlaybackRate.Enabled = APPMODEL.TextToSpeechLicenseAvailable
        lblPlaybackRate.Visible = True

        tbPlaybackRate.Size = New Size(CInt(pnlTTS.Width / 2), lblTTS.Height)
        tbPlaybackRate.Location = New System.Drawing.Point(INDENT, CInt(lblPlaybackRate.Top + lblPlaybackRate.Height + 5))
        tbPlaybackRate.Enabled = APPMODEL.TextToSpeechLicenseAvailable
        tbPlaybackRate.Visible = True
        ' The speech rate slider runs from -10 to 10. The stored playback rate must be within that
        ' range, or assigning Value throws.
        tbPlaybackRate.Minimum = -10
        tbPlaybackRate.Maximum = 10
        tbPlaybackRate.Value = APPSETTINGS.TTSPlaybackRate

        ' Automatic bookmarks
        chkTTSBookmarks.Size = New Size(pnlTTS.Width, lblTTS.Height)
        chkTTSBookmarks.Location = New System.Drawing.Point(INDENT, CInt(tbPlaybackRate.Top + tbPlaybackRate.Height + 5))
        chkTTSBookmarks.Visible = True
        chkTTSBookmarks.Checked = APPSETTINGS.TTSAutomaticBookmarks

        ' Automatic subtitles
        chkTTSSubtitles.Size = New Size(pnlTTS.Width, lblTTS.Height)
        chkTTSSubtitles.Location = New System.Drawing.Point(INDENT, CInt(chkTTSBookmarks.Top + chkTTSBookmarks.Height + 5))
        chkTTSSubtitles.Visible = True
        chkTTSSubtitles.Checked = APPSETTINGS.TTSAutomaticSubtitles

        ' Automatic beep
        chkTTSBeep.Size = New Size(pnlTTS.Width, lblTTS.Height)
        chkTTSBeep.Location = New System.Drawing.Point(INDENT, CInt(chkTTSSubtitles.Top + chkTTSSubtitles.Height + 5))
        chkTTSBeep.Visible = True
        chkTTSBeep.Checked = APPSETTINGS.TTSAutomaticBeep

        ' automatic silence
        chkTTSSilence.Size = New Size(pnlTTS.Width, lblTTS.Height)
        chkTTSSilence.Location = New System.Drawing.Point(INDENT, CInt(chkTTSBeep.Top + chkTTSBeep.Height + 5))
        chkTTSSilence.Visible = True
        chkTTSSilence.Checked = APPSETTINGS.TTSAutomaticSilence
        tbSilenceRatio.Size = New Size(300, lblTTS.Height)
        tbSilenceRatio.Location = New System.Drawing.Point(INDENT, CInt(chkTTSSilence.Top + chkTTSSilence.Height + 5))
        tbSilenceRatio.Visible = True
        ' Minimum is set to 100 while the default Maximum is still 10, so TrackBar raises Maximum
        ' to 100 before it is set to 500. The stored silence percentage must lie between 100 and
        ' 500.
        tbSilenceRatio.Minimum = 100
        tbSilenceRatio.Maximum = 500
        tbSilenceRatio.SmallChange = 5
        tbSilenceRatio.LargeChange = 20
        tbSilenceRatio.TickFrequency = 20
        tbSilenceRatio.Value = APPSETTINGS.TTSAutomaticSilencePercentage

        ' enable/disable
        chkTTSBookmarks.Enabled = APPMODEL.TextToSpeechLicenseAvailable
        chkTTSSubtitles.Enabled = APPMODEL.TextToSpeechLicenseAvailable

        ' text
        chkTTSBookmarks.Text = LOCAL.Text("PREFS_SETTINGS_TTS_CHK_BOOKMARKS", "Bookmarks for sentences")
        ' The localized note that media file streaming must be disabled is appended in parentheses
        ' to both the bookmark and subtitle captions.
        chkTTSBookmarks.Text = chkTTSBookmarks.Text & " (" & LOCAL.Text("PREFS_SETTINGS_TTS_STREAMING_DISABLE_REQUIRED", "Stream Tutor media files is required to be disabled") & ")"
        chkTTSSubtitles.Text = LOCAL.Text("PREFS_SETTINGS_TTS_CHK_SUBTITLES", "Subtitles for sentences")
        chkTTSSubtitles.Text = chkTTSSubtitles.Text & " (" & LOCAL.Text("PREFS_SETTINGS_TTS_STREAMING_DISABLE_REQUIRED", "Stream Tutor media files is required to be disabled") & ")"
        chkTTSBeep.Text = LOCAL.Text("PREFS_SETTINGS_TTS_BEEP", "Add beep after each sentence")
        ' When silence is on, the caption shows the current slider value. With a value of 150, it
        ' reads "Add silence after each sentence (150%)".
        If chkTTSSilence.Checked = True Then
            chkTTSSilence.Text = LOCAL.Text("PREFS_SETTINGS_TTS_SILENCE", "Add silence after each sentence") & " (" & tbSilenceRatio.Value & "%)"
        Else
            chkTTSSilence.Text = LOCAL.Text("PREFS_SETTINGS_TTS_SILENCE", "Add silence after each sentence")
        End If

        'WLAN
        pnlWlan.Width = pnlActivity.Width

        With lblWlan
            .Location = lblView.Location
            .Width = lblActivity.Width
            .BackColor = pnlTutor.BackColor
            .Tag = EXPANDED
            .Cursor = Cursors.Hand
            ExpandControls.Add(lblWlan)
        End With

        With chkDisableScreenTransfer
            .Location = New System.Drawing.Point(INDENT, CInt(lblWlan.Top + lblWlan.Height + 3))
            .Width = .Parent.Width - .Left
            .Checked = Not APPMODEL.ScreenTransferEnabled
            .Enabled = True
        End With

        With lblLANConntype
            .Location = New System.Drawing.Point(INDENT, CInt(chkDisableScreenTransfer.Top + chkDisableScreenTransfer.Height + 7))
            .Width = .Parent.Width - .Left
        End With

        rbLAN.Location = New System.Drawing.Point(46, CInt(lblLANConntype.Top + lblLANConntype.Height + 1))
        rbLAN.Width = rbLAN.Parent.Width - rbLAN.Left
        ' Each connection-type radio button is checked only when the stored connection mode equals
        ' its type. The multipoint button is always positioned but is visible only when multipoint
        ' is enabled.
        rbLAN.Checked = (APPMODEL.ConnectionMode = ConnectionType.LAN)
        rbLAN.Enabled = True


        rbWLANSlow.Location = New System.Drawing.Point(rbLAN.Left, rbLAN.Top + rbLAN.Height + 1)
        rbWLANSlow.Width = rbWLANSlow.Parent.Width - rbWLANSlow.Left
        rbWLANSlow.Checked = (APPMODEL.ConnectionMode = ConnectionType.SLOWWLAN)
        rbWLANSlow.Enabled = True

        rbWLANFast.Location = New System.Drawing.Point(rbLAN.Left, rbWLANSlow.Top + rbWLANSlow.Height + 1)
        rbWLANFast.Width = rbWLANFast.Parent.Width - rbWLANFast.Left
        rbWLANFast.Checked = (APPMODEL.ConnectionMode = ConnectionType.FASTWLAN)
        rbWLANFast.Enabled = True

        rbMultipoint.Location = New System.Drawing.Point(rbLAN.Left, rbWLANFast.Top + rbWLANFast.Height + 1)
        rbMultipoint.Width = rbMultipoint.Parent.Width - rbMultipoint.Left
        rbMultipoint.Checked = (APPMODEL.ConnectionMode = ConnectionType.MULTI_POINT)
        rbMultipoint.Enabled = True
        rbMultipoint.Visible = APPMODEL.MultiPointEnabled

        ' The extra gap is one radio row, the WLAN-fast height plus 1, and applies only when
        ' multipoint is enabled. For a 17-pixel row, the unicast box sits 18 pixels further down.
        ' With multipoint disabled, it takes the hidden multipoint row's place.
        Dim iMultipointGap As Integer = rbWLANFast.Height + 1

        If APPMODEL.MultiPointEnabled = False Then
            iMultipointGap = 0
        End If

        With chkUnicast
            .Location = New Point(rbMultipoint.Left, rbMultipoint.Top + rbMultipoint.Height + 1 + iMultipointGap)
            .Width = .Parent.Width - .Left
            .Checked = APPMODEL.UseUnicast
            .Enabled = True
            .Visible = True
        End With

        ' The WLAN section's expanded height ends 5 pixels below the unicast checkbox.
        pnlWlan.Tag = chkUnicast.Top + chkUnicast.Height + 5

        UpdatePanelHeight(lblWlan)

        ' UpdateSettingPanels runs only after every Settings section has its Tag and its
        ' UpdatePanelHeight call, so all section heights are already in place when it runs.
        UpdateSettingPanels()

        'SYSTEM
        With pnlSystem
            .Location = pnlTutor.Location
            .BackColor = pnlTutor.BackColor
            .Size = pnlTutor.Size
            .Enabled = True
        End With

        With lblLogsCaption
            .Location = New Point(5, GAP_Y)
        End With
        ' Exactly one log radio button is checked, chosen by ExtremeLogging. The four log links
        ' below it are stacked with no gap, except for GAP_Y above the remove link.
        With rbLogsStandard
            .Location = New Point(INDENT, lblLogsCaption.Top + lblLogsCaption.Height + 3)
            .Width = .Parent.Width - .Left
            .Checked = (APPMODEL.ExtremeLogging = False)
            .Enabled = True
        End With
        With rbLogsExtended
            .Location = New Point(INDENT, rbLogsStandard.Top + rbLogsStandard.Height)
            .Width = rbLogsStandard.Width
            .Checked = (APPMODEL.ExtremeLogging = True)
            .Enabled = True
        End With
        With lnkLogsOpen
            .Location = New Point(INDENT, rbLogsExtended.Top + rbLogsExtended.Height + 3)
            .Width = rbLogsExtended.Width
            .Enabled = True

        End With
        With lnkLogsTutor
            .Location = New Point(INDENT, lnkLogsOpen.Top + lnkLogsOpen.Height)
            .Width = lnkLogsOpen.Width
            .Enabled = True
        End With

        With lnkLogsCompress
            .Location = New Point(INDENT, lnkLogsTutor.Top + lnkLogsTutor.Height)
            .Width = lnkLogsOpen.Width
            .Enabled = True
        End With

        With lnkLogsRemove
            .Location = New Point(INDENT, lnkLogsCompress.Top + lnkLogsCompress.Height + GAP_Y)
            .Width = lnkLogsOpen.Width
            .Enabled = True
        End With
        ' The log panel ends GAP_Y below the remove link, and the system configuration panel
        ' starts exactly at that bottom edge.
        pnlLogs.Height = lnkLogsRemove.Top + lnkLogsRemove.Height + GAP_Y

        With pnlSystemConfig
            .Location = New Point(pnlLogs.Left, pnlLogs.Top + pnlLogs.Height)
            .BackColor = pnlTutor.BackColor
        End With
        With lblSystemConfigCaption
            .Location = New Point(5, GAP_Y)
        End With
        With btnSystemConfig
            .AutoSize = True
            .BackColor = BRAND.CLASSROOM_BACK_COLOR
            .Location = New Point(INDENT, lblSystemConfigCaption.Top + lblSystemConfigCaption.Height + 5)
            ' On Vista or later, the system configuration button gets the shield icon, as the
            ' server address button does.
            If APPMODEL.OSVersion >= BrandPridelio.TutorCommon.WinOSVersion.Vista Then VS.AddShieldToButton(btnSystemConfig)
        End With

        ' Streamserver
        With lblSelectedStreamerCaption
            .Location = New Point(INDENT, 15)
        End With

        With lblSelectedStreamer
            .Location = New Point(lblSelectedStreamerCaption.Left, lblSelectedStreamerCaption.Top + lblSelectedStreamerCaption.Height)
            .Height = GAP_X
        End With

        With btnStreamServerDeselect
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = IconIndex.CLEAR
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            .ButtonText = ""
            .Top = lblSelectedStreamer.Top
            .Left = lblSelectedStreamer.Left + lblSelectedStreamer.Width + 2
            ' The deselect button shows only the CLEAR icon, with empty text. It sits 2 pixels to
            ' the right of the selected-streamer label and is added into pnlLiveStream.
            pnlLiveStream.Controls.Add(btnStreamServerDeselect)
            .Parent = pnlLiveStream
        End With

        With lblStreamers
            .Location = New Point(lblSelectedStreamer.Left, lblSelectedStreamer.Top + lblSelectedStreamer.Height + GAP_Y)
        End With

        With pnlLiveStream
            .Location = pnlTutor.Location
            .BackColor = pnlTutor.BackColor
            .Size = pnlTutor.Size
            .Enabled = True
        End With

        With lstStreamers
            .Location = New Point(lblStreamers.Left, lblStreamers.Top + lblStreamers.Height)
            .Height = 150
            ' Column 1 fills the list width left over after column 0, minus 5 pixels. Items are
            ' sorted in descending order by the comparer built for column 0.
            .Columns(1).Width = .Width - .Columns(0).Width - 5
            .FullRowSelect = True
            .Sorting = SortOrder.Descending
            .ListViewItemSorter = New clsListViewItemComparer(0, lstStreamers)
        End With

        With btnStreamersRefresh
            pnlLiveStream.Controls.Add(btnStreamersRefresh)
            .Parent = pnlLiveStream
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(lstStreamers.Left, lstStreamers.Top + lstStreamers.Height + 7)
            ' Refresh, select, remove and edit start disabled; only the add button starts enabled.
            ' The add button sits GAP_Y to the right of the select button, while the other buttons
            ' are 2 pixels apart.
            .Enabled = False
        End With

        With btnStreamServerSelect
            pnlLiveStream.Controls.Add(btnStreamServerSelect)
            .Parent = pnlLiveStream
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(btnStreamersRefresh.Left + btnStreamersRefresh.Width + 2, lstStreamers.Top + lstStreamers.Height + 7)
            .Enabled = False
        End With

        With btnStreamServerAdd
            pnlLiveStream.Controls.Add(btnStreamServerAdd)
            .Parent = pnlLiveStream


            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(btnStreamServerSelect.Left + btnStreamServerSelect.Width + GAP_Y, btnStreamServerSelect.Top)
            .Enabled = True
        End With

        With btnStreamServerRemove
            pnlLiveStream.Controls.Add(btnStreamServerRemove)
            .Parent = pnlLiveStream
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(btnStreamServerAdd.Left + btnStreamServerAdd.Width + 2, btnStreamServerAdd.Top)
            .Enabled = False
        End With

        With btnStreamServerEdit
            pnlLiveStream.Controls.Add(btnStreamServerEdit)
            .Parent = pnlLiveStream
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(btnStreamServerRemove.Left + btnStreamServerRemove.Width + 2, btnStreamServerRemove.Top)
            .Enabled = False
        End With

        With btnVideoCardConfig
            pnlLiveStream.Controls.Add(btnVideoCardConfig)
            .Parent = pnlLiveStream

            .ButtonImageList = BRAND.ilstTabButtonGray
            .ButtonAutoWidth = False
            .ButtonBorderLeft = True
            .ButtonBorderRight = True
            .ButtonBorderBottom = True
            .ButtonBorderTop = True

            .Location = New Point(btnStreamersRefresh.Left, btnStreamersRefresh.Top + btnStreamersRefresh.Height + GAP_X)
            ' The video card button is hidden, and gbStreamRate is placed at the same spot GAP_X
            ' below the refresh button.
            .Visible = False
        End With

        With gbStreamRate
            .Location = New Point(btnStreamersRefresh.Left, btnStreamersRefresh.Top + btnStreamersRefresh.Height + GAP_X)
            .Enabled = True
        End With

        ' The stream-rate radio buttons form two columns 80 pixels wide. Best, High and Medium go
        ' down the left column, and Low and Mobile sit beside Best and High. Each Tag takes the
        ' StreamVideoQuality entry at index 0 to 4.
        With rbStreamRateBest
            .Location = New Point(GAP_Y, GAP_X)
            .Tag = BrandPridelio.TutorCommon.Array.StreamVideoQuality(0)
            .Width = 80
        End With

        With rbStreamRateHigh
            .Location = New Point(rbStreamRateBest.Left, rbStreamRateBest.Top + rbStreamRateBest.Height)
            .Tag = BrandPridelio.TutorCommon.Array.StreamVideoQuality(1)
            .Width = rbStreamRateBest.Width
        End With

        With rbStreamRateMedium
            .Location = New Point(rbStreamRateHigh.Left, rbStreamRateHigh.Top + rbStreamRateHigh.Height)
            .Tag = BrandPridelio.TutorCommon.Array.StreamVideoQuality(2)
        End With

        With rbStreamRateLow
            .Location = New Point(rbStreamRateBest.Left + rbStreamRateBest.Width, rbStreamRateBest.Top)
            .Tag = BrandPridelio.TutorCommon.Array.StreamVideoQuality(3)
            .Width = rbStreamRateBest.Width
        End With

        With rbStreamRateMobile
            .Location = New Point(rbStreamRateHigh.Left + rbStreamRateHigh.Width, rbStreamRateHigh.Top)
            .Tag = BrandPridelio.TutorCommon.Array.StreamVideoQuality(4)
            .Width = rbStreamRateBest.Width
        End With


        ' The group is sized to contain the right column plus 5 pixels. Its height comes from the
        ' bottom of Medium, the lowest button in the group.
        gbStreamRate.Width = rbStreamRateMobile.Left + rbStreamRateMobile.Width + 5
        gbStreamRate.Height = rbStreamRateMedium.Top + rbStreamRateMedium.Height + GAP_Y

        Dim strConfigValue As String = ""

        ' Every control in the group box is cast to RadioButton, so the group must contain only
        ' radio buttons. The entry at index 6 of StreamSetupInfo is compared with each Tag, and
        ' the first match is selected. If nothing matches, no button is selected by this loop.
        For Each rb As RadioButton In gbStreamRate.Controls

            strConfigValue = APPMODEL.StreamSetupInfo.Item(6)

            ' `Is Nothing = False` is read as (strConfigValue Is Nothing) = False, which guards
            ' against a missing entry. String.Equals(Object) matches only when the Tag is a String
            ' with the same characters.
            If strConfigValue Is Nothing = False AndAlso strConfigValue.Equals(rb.Tag) Then
                rb.Select()
                Exit For
            End If

        Next

        With gbVideoInput
            ' The video-input group fills the space from the right of the rate group, plus 5
            ' pixels, to the right edge of the streamers list, and takes the rate group's height.
            .Width = lstStreamers.Left + lstStreamers.Width - gbStreamRate.Left - gbStreamRate.Width
            .Location = New Point(gbStreamRate.Left + gbStreamRate.Width + 5, gbStreamRate.Top)
            .Enabled = True
        End With

        ' The input Tags are taken out of array order: Composite1 gets index 2, Composite2 index
        ' 3, CompViaSvideo index 1 and SVideo1 index 0. The loop below compares them with
        ' StreamSetupInfo entry 27.
        With rbComposite1
            .Location = New Point(GAP_Y, GAP_X)
            .Tag = BrandPridelio.TutorCommon.Array.StreamVideoInput.GetValue(2)
        End With

        With rbComposite2
            .Location = New Point(rbComposite1.Left, rbComposite1.Top + rbComposite1.Height + 2)
            .Tag = BrandPridelio.TutorCommon.Array.StreamVideoInput.GetValue(3)
        End With

        With rbCompViaSvideo
            .Location = New Point(rbComposite2.Left, rbComposite2.Top + rbComposite2.Height + 2)
            .Tag = BrandPridelio.TutorCommon.Array.StreamVideoInput.GetValue(1)
        End With

        With rbSVideo1
            .Location = New Point(rbComposite1.Left + rbComposite1.Width, rbComposite1.Top)
            .Tag = BrandPridelio.TutorCommon.Array.StreamVideoInput.GetValue(0)
        End With

        gbVideoInput.Height = gbStreamRate.Height

        For Each rb As RadioButton In gbVideoInput.Controls

            strConfigValue = APPMODEL.StreamSetupInfo.Item(27)

            If strConfigValue Is Nothing = False AndAlso strConfigValue.Equals(rb.Tag) Then
                rb.Select()
                Exit For
            End If

        Next

        With gbVideoSize
            ' The width is a Double division that is converted to Integer on assignment. The size,
            ' deinterlace and norm groups all use this width and sit 2 pixels apart in one row.
            .Width = lstStreamers.Width / 3
            .Location = New Point(gbStreamRate.Left, gbStreamRate.Top + gbStreamRate.Height + 5)
            .Enabled = True
        End With

        With rbVideoSizeD1
            .Location = New Point(GAP_Y, GAP_X)
            .Tag = BrandPridelio.TutorCommon.Array.StreamVideoSize.GetValue(0)
        End With

        With rbVideoSizeCIF
            .Location = New Point(rbVideoSizeD1.Left, rbVideoSizeD1.Top + rbVideoSizeD1.Height)
            .Tag = BrandPridelio.TutorCommon.Array.StreamVideoSize.GetValue(1)
        End With

        With rbVideoSizeGCIF
            .Location = New Point(rbVideoSizeCIF.Left, rbVideoSizeCIF.Top + rbVideoSizeCIF.Height)
            .Tag = BrandPridelio.TutorCommon.Array.StreamVideoSize.GetValue(2)
        End With

        gbVideoSize.Height = rbVideoSizeGCIF.Top + rbVideoSizeGCIF.Height + GAP_Y

        ' The size, deinterlace and norm groups use the same first-match loop as the rate group,
        ' against StreamSetupInfo entries 14, 16 and 22.
        For Each rb As RadioButton In gbVideoSize.Controls

            strConfigValue = APPMODEL.StreamSetupInfo.Item(14)

            If strConfigValue Is Nothing = False AndAlso strConfigValue.Equals(rb.Tag) Then
                rb.Select()
                Exit For
            End If

        Next

        With gbDeinterlace
            .Width = gbVideoSize.Width
            .Location = New Point(gbVideoSize.Left + gbVideoSize.Width + 2, gbVideoSize.Top)
            .Enabled = True
        End With

        With rbDeinterlaceNone
            .Location = New Point(GAP_Y, GAP_X)
            .Tag = BrandPridelio.TutorCommon.Array.StreamVideoDeinterlace.GetValue(0)
        End With

        With rbDeinterlaceScale
            .Location = New Point(rbDeinterlaceNone.Left, rbDeinterlaceNone.Top + rbDeinterlaceNone.Height)
            .Tag = BrandPridelio.TutorCommon.Array.StreamVideoDeinterlace.GetValue(1)
        End With

        With rbDeinterlaceX
            .Location = New Point(rbDeinterlaceScale.Left, rbDeinterlaceScale.Top + rbDeinterlaceScale.Height)
            .Tag = BrandPridelio.TutorCommon.Array.StreamVideoDeinterlace.GetValue(2)
        End With

        gbDeinterlace.Height = rbDeinterlaceX.Top + rbDeinterlaceX.Height + GAP_Y

        For Each rb As RadioButton In gbDeinterlace.Controls

            strConfigValue = APPMODEL.StreamSetupInfo.Item(16)

            If strConfigValue Is Nothing = False AndAlso strConfigValue.Equals(rb.Tag) Then
                rb.Select()
                Exit For
            End If

        Next

        With gbNorm
            .Width = gbVideoSize.Width
            .Location = New Point(gbDeinterlace.Left + gbDeinterlace.Width + 2, gbDeinterlace.Top)
            .Enabled = True
        End With

        With rbNormPal
            .Location = New Point(GAP_Y, GAP_X)
            .Tag = BrandPridelio.TutorCommon.Array.StreamVideoNorm.GetValue(0)
        End With

        With rbNormNTSC
            .Location = New Point(rbNormPal.Left, rbNormPal.Top + rbNormPal.Height)
            .Tag = BrandPridelio.TutorCommon.Array.StreamVideoNorm.GetValue(1)
        End With

        gbNorm.Height = rbNormNTSC.Top + rbNormNTSC.Height + GAP_Y

        For Each rb As RadioButton In gbNorm.Controls

            strConfigValue = APPMODEL.StreamSetupInfo.Item(22)

            If strConfigValue Is Nothing = False AndAlso strConfigValue.Equals(rb.Tag) Then
                rb.Select()
                Exit For
            End If

        Next

        With lnkStreamCompnentMissing
            .Location = New Point(btnStreamersRefresh.Left, gbDeinterlace.Top + gbDeinterlace.Height + GAP_Y)
            .Visible = False
        End With

        With lnkWaitCancel
            ' The wait-cancel link is placed 5 pixels above its parent's bottom edge. BringToFront
            ' draws it above any sibling controls that overlap that area.
            .Top = .Parent.Height - .Height - 5
            .BringToFront()
        End With

        'EXCEPTION
        With lnkTutorFileException
            .Parent = pnlBottom
            .Text = " "
            .Location = New Point(pnlTutor.Left + 150, 5)
            ' The red exception links appear only when a write is not possible: the first when the
            ' tutor file cannot be written, the second when the application settings cannot be
            ' written. Their text starts as a single space.
            .Visible = Not APPMODEL.TutorFileWritable
            .LinkColor = Color.Red
        End With

        With lnkApplicationException
            .Parent = pnlBottom
            .Text = " "
            .Location = New Point(lnkTutorFileException.Left, lnkTutorFileException.Top + lnkTutorFileException.Height)
            .Visible = Not APPSETTINGS.WritingPossible
        End With

        With pnlBottom
            ' The 40-pixel bottom strip spans the same width as the form and starts GAP_Y below
            ' pnlTutor.
            .Size = New Size(pnlTutor.Left + pnlTutor.Width + GAP_X, 40)
            .Location = New Point(0, pnlTutor.Top + pnlTutor.Height + GAP_Y)
            .BackColor = BRAND.CurrentBrand.BackGroundColor
        End With

        With lblStatus
            .Text = ""
            ' The status label and the Close button are centred vertically in the 40-pixel strip.
            ' A 13-pixel label gives (40 - 13) / 2 = 13.5, which is converted to 14. A 20-pixel
            ' button gives 10.
            .Location = New Point(pnlTutor.Left, (pnlBottom.Height - lblStatus.Height) / 2)
            .Visible = True
        End With

        With btnClose
            pnlBottom.Controls.Add(btnClose)
            .Parent = pnlBottom
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(pnlBottom.Width - btnClose.Width - 30, (pnlBottom.Height - btnClose.Height) / 2)
        End With

        ' The form height leaves 40 pixels below the bottom strip. The width matches pnlBottom's,
        ' derived from pnlTutor.
        Me.Height = pnlBottom.Top + pnlBottom.Height + 40
        Me.Width = pnlTutor.Left + pnlTutor.Width + GAP_X

        'Classroom Folder Exception
        With lnkClassFileException
            ' The class-folder exception link is shown only when verifying the class directory
            ' reports that it does not exist. It is placed 3 pixels above its parent's bottom
            ' edge.
            .Visible = Not clsAppController.VerifyTutorClassDirExistence(APPMODEL.TutorPreference.ClassDirectory, True, False)
            .LinkColor = Color.Red
            .Location = New Point(lnkApplicationException.Left, .Parent.Height - .Height - 3)
        End With

        ' The second CultureChanged call runs after every control has been created, positioned and
        ' filled, so any text it assigns is applied last.
        CultureChanged()

        ' The streamer list is refreshed only after lstStreamers has its columns, sort order and
        ' comparer.
        UpdateStreamServersList()

        MySTM.GetStreamServers()

        ' The laid-out size becomes the minimum, so the form can grow but never shrink below what
        ' the layout code computed.
        MinimumSize = Size

        ' enable anchors
        pnlTutor.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ' Anchors are switched on only after every size and the form size have been assigned.
        ' Setting them earlier would make anchored panels stretch or move while Me.Height and
        ' Me.Width were being set above.
        pnlBottom.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        pnlTutorSettings.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        pnlSettings.Anchor = pnlTutor.Anchor
        pnlSystem.Anchor = pnlTutor.Anchor
        pnlLiveStream.Anchor = pnlTutor.Anchor
        pnlLogin.Anchor = pnlTutor.Anchor
        btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right

        lnkTutorFileException.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        lnkApplicationException.Anchor = lnkTutorFileException.Anchor

        pnlActivity.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        pnlAudio.Anchor = pnlActivity.Anchor
        pnlFolders.Anchor = pnlActivity.Anchor
        pnlInternet.Anchor = pnlActivity.Anchor
        pnlScreenTransfer.Anchor = pnlActivity.Anchor
        pnlThumbNail.Anchor = pnlActivity.Anchor
        pnlView.Anchor = pnlActivity.Anchor
        pnlWlan.Anchor = pnlActivity.Anchor
        pnlTTS.Anchor = pnlActivity.Anchor
        pnlExpandCollapse.Anchor = pnlActivity.Anchor
        pnlMonitorLine.Anchor = pnlActivity.Anchor

        ' Setting Checked, Value, SelectedIndex and SelectedValue above can raise change events.
        ' This flag becomes True only after all of those starting values are in place.
        m_bFormLoaded = True

    End Sub

End Class
