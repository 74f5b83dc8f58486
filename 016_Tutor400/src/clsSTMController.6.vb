' Sends file, URL and program launch and close commands, plus browser blocking, to one user, one
' session or the whole classroom through the STM workstation operations, and reacts to the STM
' change notifications that follow. Each public overload checks its target, logs a "<-" line and
' passes the underlying STM object to a private worker typed as Object. The worker casts that
' object to STM.Objects.IItem, fills a PropertyBag and calls the STM operation, always with
' Classroom as the context. The change handlers re-run themselves on the view's thread, log a "->"
' line and refresh the launched-program or session-file views.
Imports STM
Imports System.IO
Imports CMCCommon.CMCCommonDefs
Imports STM.Names

Partial Public Class clsSTMController
    Implements IDisposable

#Region "Member Variables"

    ''' <summary>
    ''' Bag key that marks a launched document as a player file; LaunchFile only writes it when the
    ''' flag is True, so a missing key is the false case.
    ''' </summary>
    Friend Const PN_DOCS_PLAYERFILE As String = "PLAYERFILE"
#End Region

#Region "Property Routines"

#End Region

#Region "App Control -- Files & Programs"

#Region "DisableBrowsers"

    ''' <summary>
    ''' Blocks or unblocks browsers in a single session; returns False without logging when the
    ''' session or its STM session is Nothing.
    ''' </summary>
    Public Function DisableBrowsers(ByVal oSes As clsSession, ByVal bDisable As Boolean, ByVal sBrowsers As String) As Boolean
        If oSes Is Nothing Then Return False
        If oSes.STMSession Is Nothing Then Return False
        APPLOG.WriteLine("<- DisableBrowsers session   ID: " & oSes.ID.ToString & "  Disable: " & bDisable.ToString.ToUpper(System.Globalization.CultureInfo.InvariantCulture) & "  Browsers: " & sBrowsers)
        Return DisableBrowsers(oSes.STMSession, bDisable, sBrowsers)
    End Function

    ''' <summary>
    ''' Same as the session overload but aimed at the whole Classroom object.
    ''' </summary>
    Public Function DisableBrowsers(ByVal bDisable As Boolean, ByVal sBrowsers As String) As Boolean
        If Classroom Is Nothing Then Return False
        APPLOG.WriteLine("<- DisableBrowsers all       Disable: " & bDisable.ToString.ToUpper(System.Globalization.CultureInfo.InvariantCulture) & "  Browsers: " & sBrowsers)
        Return DisableBrowsers(Classroom, bDisable, sBrowsers)
    End Function

    ''' <summary>
    ''' Worker shared by both DisableBrowsers overloads. oDest must implement STM.Objects.IItem or
    ''' DirectCast throws, and sBrowsers must not be Nothing because Replace is called on it. The
    ''' returned value is whatever the last SetState call left in the class-level bOK.
    ''' </summary>
    Private Function DisableBrowsers(ByVal oDest As Object, ByVal bDisable As Boolean, ByVal sBrowsers As String) As Boolean
        Dim bag As New STM.Objects.PropertyBag
        ' Both inherit flags are set on the one bag, which is reused for every SetState call
        ' below.
        bag.SessionsInherit = True
        bag.Inherit = True
        ' The list arrives semicolon-separated and is stored pipe-separated, e.g. "a.exe;b.exe"
        ' becomes "a.exe|b.exe".
        sBrowsers = sBrowsers.Replace(";", "|")
        Dim oItem As STM.Objects.IItem = DirectCast(oDest, STM.Objects.IItem)

        If bDisable Then
            ' The deny list is applied first, on its own.
            bag.SetProperty(Names.Workstation.Programs._Path & Names._Separator & RROBJ_WKSCTRL_PROP_DENY_APP_LIST, sBrowsers)
            bOK = m_STM.CommonOperations.SetState(Classroom, oItem, bag)

            ' The same bag still holds the deny list, so this second SetState sends the list and
            ' the deny mode together; its result overwrites the first bOK.
            bag.SetProperty(Names.Workstation.Programs._Path & Names._Separator & RROBJ_WKSCTRL_PROP_APP_MAN_MODE, RROBJ_WKS_APP_MODE_DENY)
            bOK = m_STM.CommonOperations.SetState(Classroom, oItem, bag)

            'Event setting - Sizing of browsers state
            MYWORKSTATION.SetSTMProperty(Names.Events._Path & Names._Separator & Names.Events._OnDelete & Names._Separator &
                                    Names.Events._Classroom & Names._Separator & Names.Workstation.Programs._Path & Names._Separator & _
                                    RROBJ_WKSCTRL_PROP_ALLOW_APP_LIST, Classroom, False, False)
            ' Each of these three calls writes a path of the form Events, OnDelete, Classroom,
            ' Programs path and one property (allow list, deny list, mode), joined by
            ' Names._Separator, on MYWORKSTATION. Their results are not checked and do not affect
            ' bOK.
            MYWORKSTATION.SetSTMProperty(Names.Events._Path & Names._Separator & Names.Events._OnDelete & Names._Separator &
                                    Names.Events._Classroom & Names._Separator & Names.Workstation.Programs._Path & Names._Separator & _
                                    RROBJ_WKSCTRL_PROP_DENY_APP_LIST, Classroom, False, False)
            MYWORKSTATION.SetSTMProperty(Names.Events._Path & Names._Separator & Names.Events._OnDelete & Names._Separator &
                                    Names.Events._Classroom & Names._Separator & Names.Workstation.Programs._Path & Names._Separator & _
                                    RROBJ_WKSCTRL_PROP_APP_MAN_MODE, Classroom, False, False)
        Else
            ' Unblocking only puts the application mode back to default; the deny list written
            ' earlier is not cleared here.
            bag.SetProperty(Names.Workstation.Programs._Path & Names._Separator & RROBJ_WKSCTRL_PROP_APP_MAN_MODE, RROBJ_WKS_APP_MODE_DEFAULT)
            bOK = m_STM.CommonOperations.SetState(Classroom, oItem, bag)
        End If

        If bOK = False Then
            APPLOG.WriteLine("DisableBrowsers property setting returned error")
        End If
        Return bOK
    End Function

#End Region

    ''' <summary>
    ''' Opens a file for one user. Arguments from the launch info are passed on, but InitiationView
    ''' is not, so the 6-argument LaunchFile sends 0.
    ''' </summary>
    Public Function LaunchFileToUser(ByVal oUser As clsUser, ByVal oFLInfo As clsFileLaunchInfo) As Boolean
        If oUser Is Nothing Then Return False
        If oUser.STMUser Is Nothing Then Return False
        If oFLInfo Is Nothing Then Return False
        APPLOG.WriteLine("<- LaunchFile to user        ID: " & oUser.ID.ToString & _
                         "  File: " & oFLInfo.FileWinFullName & _
                         "  DocState: " & oFLInfo.DocState & _
                         "  WinState: " & oFLInfo.WinState & _
                         "  PlayerFile: " & oFLInfo.PlayerFile.ToString.ToUpperInvariant & _
                         "  Arguments: " & oFLInfo.Args)

        Return LaunchFile(oUser.STMUser, oFLInfo.FileWinFullName, oFLInfo.DocState, oFLInfo.WinState, oFLInfo.PlayerFile, oFLInfo.Args)
    End Function

    ''' <summary>
    ''' If the file is under UNC path only OpenDocument will be called, 
    ''' unless bUseCopyAndLaunch is set to true
    ''' </summary>
    ''' <param name="oSes"></param>
    ''' <param name="oFLInfo"></param>
    ''' <param name="bUseCopyAndLaunch">
    ''' When set to true - CopyFile followed by OpenDocument will be called
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LaunchFileToSession(ByVal oSes As clsSession, ByVal oFLInfo As clsFileLaunchInfo, _
                                        ByVal bUseCopyAndLaunch As Boolean) As Boolean
        ' Opens a file in a session, either directly or by copying it to the session share first.
        ' Copying is forced whenever the path is not a UNC path. With bUseCopyAndLaunch False, the
        ' direct OpenDocument route is taken only for UNC paths.
        If oFLInfo Is Nothing Then Return False
        If oSes Is Nothing Then Return False
        If oSes.STMSession Is Nothing Then Return False

        Dim sServer As String = ""
        If bUseCopyAndLaunch = False Then
            ' IsUNCPath also fills sServer, which is not read afterwards.
            bUseCopyAndLaunch = Not clsAppController.IsUNCPath(oFLInfo.FileWinFullName, sServer)
        End If

        If bUseCopyAndLaunch Then
            ' This branch changes the caller's launch info object: quotes are stripped from the
            ' name and the share name is overwritten before it is handed to
            ' SendFileToSessionShare.
            oFLInfo.FileWinFullName = oFLInfo.FileWinFullName.Replace("""", "")
            oFLInfo.ShareName = SHARE_SESSION_FILES
            Return SendFileToSessionShare(oSes, oFLInfo)
        Else
            APPLOG.WriteLine("<- LaunchFile to session     ID: " & oSes.ID.ToString & _
                             "  File: " & oFLInfo.FileWinFullName & _
                             "  DocState: " & oFLInfo.DocState & _
                             "  WinState: " & oFLInfo.WinState & _
                             "  PlayerFile: " & oFLInfo.PlayerFile.ToString.ToUpperInvariant & _
                             "  CopyAndLaunch: " & bUseCopyAndLaunch.ToString.ToUpperInvariant)

            ' The direct route sends no arguments and converts InitiationView to Integer for the
            ' view key.
            Return LaunchFile(oSes.STMSession, oFLInfo.FileWinFullName, oFLInfo.DocState, oFLInfo.WinState, oFLInfo.PlayerFile, "", CInt(oFLInfo.InitiationView))
        End If
    End Function

    Private Function LaunchFile(ByVal oDest As Object, _
                                ByVal sFileName As String, _
                                ByVal sDocState As String, _
                                ByVal sWinState As String, _
                                ByVal bPlayerFile As Boolean, _
                                ByVal sArguments As String) As Boolean
        ' Convenience overload that sends 0 as the initiate-view value.
        Return LaunchFile(oDest, sFileName, sDocState, sWinState, bPlayerFile, sArguments, 0)

    End Function

    ''' <summary>
    ''' Builds the document bag and asks STM to open sFileName on the destination. oDest must
    ''' implement IItem.
    ''' </summary>
    Private Function LaunchFile(ByVal oDest As Object, _
                                ByVal sFileName As String, _
                                ByVal sDocState As String, _
                                ByVal sWinState As String, _
                                ByVal bPlayerFile As Boolean, _
                                ByVal sArguments As String, _
                                ByVal iInitiateView As Integer) As Boolean
        ' Set property bag
        Dim bag As New STM.Objects.PropertyBag
        Dim oDestination As STM.Objects.IItem = DirectCast(oDest, STM.Objects.IItem)

        ' Only a True flag is written; False leaves the key out of the bag.
        If bPlayerFile = True Then
            bag.SetProperty(PN_DOCS_PLAYERFILE, bPlayerFile)
        End If
        bag.SetProperty(RROBJ_DOCCTRL_PROP_DOCNAME, sFileName)
        bag.SetProperty(RROBJ_DOCCTRL_PROP_DOCWINDOW, sWinState)
        bag.SetProperty(RROBJ_DOCCTRL_PROP_DOCSTATE, sDocState)
        ' The program state is always the append state and cannot be chosen by the caller.
        bag.SetProperty(RROBJ_PRGCTRL_PROP_PROGSTATE, RROBJ_PRGSTATE_NAME_APPEND)  '* FORMERLY PASSED AS PARAMETER

        bag.SetProperty(PN_INITIATEVIEW, iInitiateView)

        ' The result is stored in the shared bOK field as well as returned.
        bOK = m_STM.WorkstationOperations.OpenDocument(Classroom, oDestination, sFileName, bag)

        ' Success is only logged when extreme logging is on; failures are always logged.
        If bOK Then
            If APPMODEL.ExtremeLogging Then
                APPLOG.WriteLine("LaunchFile/OpenDocument returned")
            End If
        Else
            APPLOG.WriteLine("LaunchFile/OpenDocument returned error")
        End If
        Return bOK
    End Function

    ' Launch a Web Page
    Public Function LaunchURL(ByVal sUrl As String, ByVal bMaximized As Boolean) As Boolean
        ' Launches a URL to the whole classroom. Quotes are added first, e.g. page.htm becomes
        ' "page.htm", and the document is opened either maximized or restored.
        sUrl = AddQuotationMarksToURL(sUrl)
        Dim sDocState As String = RROBJ_DOCSTATE_NAME_OPENED
        Dim sWinState As String
        If bMaximized = True Then
            sWinState = RROBJ_WNDSTATE_NAME_MAXIMIZED
        Else
            sWinState = RROBJ_WNDSTATE_NAME_RESTORED
        End If
        APPLOG.WriteLine("<- LaunchURL to all          URL: " & sUrl & "  Maximized: " & bMaximized.ToString)
        Return LaunchFile(Classroom, sUrl, sDocState, sWinState, False, "")
    End Function

    ''' <summary>
    ''' Session version of LaunchURL. oSes is used without a Nothing check, so it and its STMSession
    ''' must be set.
    ''' </summary>
    Public Function LaunchURL(ByVal oSes As clsSession, ByVal sUrl As String, ByVal bMaximized As Boolean) As Boolean
        sUrl = AddQuotationMarksToURL(sUrl)
        Dim sDocState As String = RROBJ_DOCSTATE_NAME_OPENED
        Dim sWinState As String
        If bMaximized = True Then
            sWinState = RROBJ_WNDSTATE_NAME_MAXIMIZED
        Else
            sWinState = RROBJ_WNDSTATE_NAME_RESTORED
        End If
        APPLOG.WriteLine("<- LaunchURL to session      ID: " & oSes.ID.ToString & "  URL: " & sUrl & "  Maximized: " & bMaximized.ToString)
        Return LaunchFile(oSes.STMSession, sUrl, sDocState, sWinState, False, "")
    End Function

    ''' <summary>
    ''' User version of LaunchURL. It writes no "&lt;-" log line, and oUser must not be Nothing.
    ''' </summary>
    Public Function LaunchURL(ByVal oUser As clsUser, ByVal sUrl As String, ByVal bMaximized As Boolean) As Boolean
        sUrl = AddQuotationMarksToURL(sUrl)
        Dim sDocState As String
        Dim sWinState As String
        sDocState = RROBJ_DOCSTATE_NAME_OPENED
        If bMaximized = True Then
            sWinState = RROBJ_WNDSTATE_NAME_MAXIMIZED
        Else
            sWinState = RROBJ_WNDSTATE_NAME_RESTORED
        End If
        Return LaunchFile(oUser.STMUser, sUrl, sDocState, sWinState, False, "")
    End Function

    ''' <summary>
    ''' The log line shows the URL before quotes are added. The document is closed without saving
    ''' and without deleting it from a share.
    ''' </summary>
    Public Function CloseURL(ByVal oSes As clsSession, ByVal sUrl As String) As Boolean
        APPLOG.WriteLine("<- CloseURL from session     ID: " & oSes.ID.ToString & "  URL: " & sUrl)
        sUrl = AddQuotationMarksToURL(sUrl)
        Return CloseFile(oSes.STMSession, sUrl, False, False)
    End Function

    ''' <summary>
    ''' Classroom-wide URL close; passes through the public CloseFile, which returns False when
    ''' Classroom is Nothing.
    ''' </summary>
    Public Function CloseURL(ByVal sUrl As String) As Boolean
        APPLOG.WriteLine("<- CloseURL from all         URL: " & sUrl)
        sUrl = AddQuotationMarksToURL(sUrl)
        Return CloseFile(sUrl, False, False)
    End Function

    ''' <summary>
    ''' Adds a quote only to an end that lacks one: abc gives "abc", "abc gives "abc", and "abc" is
    ''' left as it is. Nothing stays Nothing.
    ''' </summary>
    Private Function AddQuotationMarksToURL(ByVal sUrl As String) As String
        If sUrl Is Nothing Then Return Nothing
        If sUrl.StartsWith("""") = False Then
            sUrl = """" & sUrl
        End If
        If sUrl.EndsWith("""") = False Then
            sUrl &= """"
        End If
        Return sUrl
    End Function

    ''' <summary>
    ''' Closes a file for one user; returns False when the user or its STM user is missing.
    ''' </summary>
    Public Function CloseFile(ByVal oUser As clsUser, ByVal sFileName As String, ByVal bAllowSave As Boolean, ByVal bDeleteFileFromShare As Boolean) As Boolean
        If oUser Is Nothing Then Return False
        If oUser.STMUser Is Nothing Then Return False
        APPLOG.WriteLine("<- CloseFile from user    ID: " & oUser.ID.ToString & "  File: " & sFileName & "  Allow save: " & bAllowSave & "  DeleteFileFromShare: " & bDeleteFileFromShare)
        Return CloseFile(oUser.STMUser, sFileName, bAllowSave, bDeleteFileFromShare)
    End Function

    Public Function CloseFile(ByVal oSes As clsSession, ByVal sFileName As String, ByVal bAllowSave As Boolean, ByVal bDeleteFileFromShare As Boolean) As Boolean
        If oSes Is Nothing Then Return False
        If oSes.STMSession Is Nothing Then Return False
        ' Quotes are stripped only when the share prefix appears after position 0; a name that
        ' merely starts with the prefix keeps its quotes. sFileName must not be Nothing.
        If sFileName.LastIndexOf(Names.File._SharePrefix) > 0 Then
            ' First remove any "" in the string - they cause trouble when trying to find the properties
            sFileName = sFileName.Replace("""", "")
        End If
        APPLOG.WriteLine("<- CloseFile from session    ID: " & oSes.ID.ToString & "  File: " & sFileName & "  Allow save: " & bAllowSave & "  DeleteFileFromShare: " & bDeleteFileFromShare)
        Return CloseFile(oSes.STMSession, sFileName, bAllowSave, bDeleteFileFromShare)
    End Function

    ''' <summary>
    ''' Classroom-wide close; returns False when Classroom is Nothing.
    ''' </summary>
    Public Function CloseFile(ByVal sFileName As String, ByVal bAllowSave As Boolean, ByVal bDeleteFileFromShare As Boolean) As Boolean
        If Classroom Is Nothing Then Return False
        APPLOG.WriteLine("<- CloseFile from all        File: " & sFileName & "  Allow save: " & bAllowSave & "  DeleteFileFromShare: " & bDeleteFileFromShare)
        Return CloseFile(Classroom, sFileName, bAllowSave, bDeleteFileFromShare)
    End Function

    ''' <summary>
    ''' Picks the exit type in fixed precedence: delete from share, then allow save, then no save.
    ''' For example, bAllowSave True with bDeleteFileFromShare True still sends the delete exit
    ''' type. The program-name key carries the file name, and document exit types are used here,
    ''' unlike CloseProgram.
    ''' </summary>
    Private Function CloseFile(ByVal oDest As Object, ByVal sFileName As String, ByVal bAllowSave As Boolean, ByVal bDeleteFileFromShare As Boolean) As Boolean
        Dim oDestination As STM.Objects.IItem = DirectCast(oDest, STM.Objects.IItem)
        Dim bag As New STM.Objects.PropertyBag
        bag.SetProperty(RROBJ_PRGCTRL_PROP_PROGNAME, sFileName)
        If bDeleteFileFromShare Then
            bag.SetProperty(RROBJ_PRGCTRL_PROP_EXITTYPE, RROBJ_DOCEXITTYPE_NAME_DELETE)
        ElseIf bAllowSave Then
            bag.SetProperty(RROBJ_PRGCTRL_PROP_EXITTYPE, RROBJ_DOCEXITTYPE_NAME_ALLOWSAVE)
        Else
            bag.SetProperty(RROBJ_PRGCTRL_PROP_EXITTYPE, RROBJ_DOCEXITTYPE_NAME_NOSAVE)
        End If
        bOK = m_STM.WorkstationOperations.CloseDocument(Classroom, oDestination, sFileName, bag)
        If bOK Then
            If APPMODEL.ExtremeLogging Then
                APPLOG.WriteLine("CloseFile/CloseDocument returned")
            End If
        Else
            APPLOG.WriteLine("CloseFile/CloseDocument returned error")
        End If
        Return bOK
    End Function

    ''' <summary>
    ''' Chooses the destination by the exact runtime type of oDest. If the type matches
    ''' MYWORKSTATION's type, oDest is treated as a clsUser. If it matches APPMODEL.ActiveSession's
    ''' type, it is treated as a clsSession. Any other object means the whole classroom.
    ''' ActiveSession must be set when that comparison is reached, and a subclass of either type
    ''' falls through to the classroom.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Function LaunchProgram(ByVal oDest As Object, ByVal bag As STM.Objects.PropertyBag) As Boolean
        If oDest Is Nothing Then
            APPLOG.WriteLine("LaunchProgram failed. Destination was NOTHING")
            Return False
        ElseIf bag Is Nothing Then
            APPLOG.WriteLine("LaunchProgram failed. Property bag was NOTHING")
            Return False
        End If

        ' The program name is read back from the caller's bag and used both for the log line and
        ' as the ExecuteProgram name.
        Dim sFileName As String = CStr(bag.GetProperty(RROBJ_PRGCTRL_PROP_PROGNAME))
        Dim sMsg As String
        Dim oTo As Object
        If oDest.GetType Is MYWORKSTATION.GetType Then
            Dim u As clsUser = DirectCast(oDest, clsUser)
            If u.STMUser Is Nothing Then Return False
            oTo = u.STMUser
            sMsg = "<- LaunchProgram to user     ID: " & u.ID.ToString
        ElseIf oDest.GetType Is APPMODEL.ActiveSession.GetType Then
            Dim s As clsSession = DirectCast(oDest, clsSession)
            If s.STMSession Is Nothing Then Return False
            oTo = s.STMSession
            sMsg = "<- LaunchProgram to session  ID: " & s.ID.ToString
        Else
            If Classroom Is Nothing Then Return False
            oTo = Classroom
            sMsg = "<- LaunchProgram to all    "
        End If
        APPLOG.WriteLine(sMsg & "  Program: " & sFileName & _
                         "  ProgState: " & CStr(bag.GetProperty(RROBJ_PRGCTRL_PROP_PROGSTATE)) & _
                         "  WinState: " & CStr(bag.GetProperty(RROBJ_PRGCTRL_PROP_PROGWINDOW)) & _
                         "  Arguments: " & CStr(bag.GetProperty(RROBJ_PRGCTRL_PROP_ARGUMENTS)))

        ' Past this point oTo is an STM user, an STM session or Classroom, and it must implement
        ' IItem.
        Dim oToAny As STM.Objects.IItem = DirectCast(oTo, STM.Objects.IItem)

        ' The caller's bag is sent unchanged.
        bOK = m_STM.WorkstationOperations.ExecuteProgram(Classroom, oToAny, sFileName, bag)
        If bOK = False Then
            APPLOG.WriteLine("LaunchProgram/ExecuteProgram returned error")
        End If

        Return bOK
    End Function

    ' Launch a Program
    Public Function LaunchPadStart(ByVal oSes As clsSession, ByVal sProgram As String, ByVal sArgument As String, ByVal sWinState As String) As Boolean
        ' Builds a program bag with the append state and routes it through LaunchProgram. That
        ' call reaches the session branch only when oSes has the same runtime type as
        ' APPMODEL.ActiveSession.
        If oSes Is Nothing Then Return False
        If oSes.STMSession Is Nothing Then Return False

        Dim bag As New STM.Objects.PropertyBag
        bag.SetProperty(RROBJ_PRGCTRL_PROP_PROGNAME, sProgram)
        bag.SetProperty(RROBJ_PRGCTRL_PROP_PROGWINDOW, sWinState)
        bag.SetProperty(RROBJ_PRGCTRL_PROP_PROGSTATE, RROBJ_PRGSTATE_NAME_APPEND)
        bag.SetProperty(RROBJ_PRGCTRL_PROP_ARGUMENTS, sArgument)

        Return LaunchProgram(oSes, bag)
    End Function

    ''' <summary>
    ''' Ends a program for one user; returns False when the user or its STM user is missing.
    ''' </summary>
    Public Function CloseProgram(ByVal oUser As clsUser, ByVal sProgName As String, ByVal bAllowSave As Boolean) As Boolean
        If oUser Is Nothing Then Return False
        If oUser.STMUser Is Nothing Then Return False
        APPLOG.WriteLine("<- CloseProgram from user    ID: " & oUser.ID.ToString & "  Program: " & sProgName & "  Allow save: " & bAllowSave)
        Return CloseProgram(oUser.STMUser, sProgName, bAllowSave)
    End Function

    Public Function CloseProgram(ByVal oSes As clsSession, ByVal sProgName As String, ByVal bAllowSave As Boolean) As Boolean
        If oSes Is Nothing Then Return False
        If oSes.STMSession Is Nothing Then Return False
        APPLOG.WriteLine("<- CloseProgram from session ID: " & oSes.ID.ToString & "  Program: " & sProgName & "  Allow save: " & bAllowSave)
        Return CloseProgram(oSes.STMSession, sProgName, bAllowSave)
    End Function

    ''' <summary>
    ''' Classroom-wide CloseProgram; returns False when Classroom is Nothing.
    ''' </summary>
    Public Function CloseProgram(ByVal sProgName As String, ByVal bAllowSave As Boolean) As Boolean
        If Classroom Is Nothing Then Return False
        APPLOG.WriteLine("<- CloseProgram from all     Program: " & sProgName & "  Allow save: " & bAllowSave)
        Return CloseProgram(Classroom, sProgName, bAllowSave)
    End Function

    ''' <summary>
    ''' Unlike CloseFile, only two exit types are possible, and they are the program exit-type
    ''' constants.
    ''' </summary>
    Private Function CloseProgram(ByVal oDest As Object, ByVal sProgName As String, ByVal bAllowSave As Boolean) As Boolean
        Dim oDestination As STM.Objects.IItem = DirectCast(oDest, STM.Objects.IItem)
        Dim bag As New STM.Objects.PropertyBag
        bag.SetProperty(RROBJ_PRGCTRL_PROP_PROGNAME, sProgName)
        If bAllowSave Then
            bag.SetProperty(RROBJ_PRGCTRL_PROP_EXITTYPE, RROBJ_PRGEXITTYPE_NAME_ALLOWSAVE)
        Else
            bag.SetProperty(RROBJ_PRGCTRL_PROP_EXITTYPE, RROBJ_PRGEXITTYPE_NAME_NOSAVE)
        End If
        ' The EndProgram result also lands in the shared bOK field.
        bOK = m_STM.WorkstationOperations.EndProgram(Classroom, oDestination, sProgName, bag)
        If bOK Then
            If APPMODEL.ExtremeLogging Then
                APPLOG.WriteLine("CloseProgram/EndProgram returned")
            End If
        Else
            APPLOG.WriteLine("CloseProgram/EndProgram returned error")
        End If
        Return bOK
    End Function

#End Region

#Region "State Handlers"

#Region "GetPrograms"

    ''' <summary>
    ''' Runs when an STM user's launched-program list changes. It does nothing during shutdown or
    ''' when no file/program target is selected.
    ''' </summary>
    Private Sub User_LaunchProgram_Changed(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pUser As STM.Objects.IUser, _
                                           ByVal a_strName As String, ByVal a_pValue As STM.Objects.IStateList, _
                                           ByVal a_StateOperation As STM.Enums.StateOperation)
        If APPMODEL.ApplicationShuttingDown Then Exit Sub
        If APPMODEL.FilePrgTarget Is Nothing Then Exit Sub
        ' Off the UI thread, the same arguments are packed in parameter order and the handler is
        ' queued on APPVIEW with BeginInvoke. The queued call repeats every check on the UI
        ' thread, so the rest of the method only runs there.
        If APPVIEW.InvokeRequired Then
            Dim args(4) As Object
            args(0) = a_pClassRoom
            args(1) = a_pUser
            args(2) = a_strName
            args(3) = a_pValue
            args(4) = a_StateOperation
            APPVIEW.BeginInvoke(New User_LaunchProgram_Changed_Delegate(AddressOf User_LaunchProgram_Changed), args)
            Exit Sub
        End If
        ' The STM user is matched to a student by workstation id and domain; an unknown
        ' workstation ends the handler.
        Dim u As clsUser = APPMODEL.Controller.GetStudentByWorkstationInfo(a_pUser.WsId.ToString, a_pUser.Domain, Classroom)
        If u Is Nothing Then Exit Sub
        ' Create is logged as LAUNCHED, and every other operation as CLOSED. The launched-program
        ' view is only refreshed when this student is the current target.
        If APPMODEL.FilePrgTarget Is u Then
            If a_StateOperation = STM.Enums.StateOperation.Create Then
                APPLOG.WriteLine("-> Program launch changed    Target: User  ID: " & u.ID.ToString & "  Program: " & a_strName & "  State: LAUNCHED")
            Else
                APPLOG.WriteLine("-> Program launch changed    Target: User  ID: " & u.ID.ToString & "  Program: " & a_strName & "  State: CLOSED")
            End If
            APPMODEL.Controller.LaunchedProgramsChanged()
        End If
        ' Runs for every matched student, whether or not it is the current target.
        u.View.SetRecPicture(-8)
    End Sub

    ''' <summary>
    ''' Session counterpart of the user handler. Same shutdown, target and thread checks.
    ''' </summary>
    Private Sub Session_LaunchProgram_Changed(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pSession As STM.Objects.ISession, _
                                              ByVal a_strName As String, ByVal a_pValue As STM.Objects.IStateList, _
                                              ByVal a_StateOperation As STM.Enums.StateOperation)
        If APPMODEL.ApplicationShuttingDown Then Exit Sub
        If APPMODEL.FilePrgTarget Is Nothing Then Exit Sub
        If APPVIEW.InvokeRequired Then
            Dim args(4) As Object
            args(0) = a_pClassRoom
            args(1) = a_pSession
            args(2) = a_strName
            args(3) = a_pValue
            args(4) = a_StateOperation
            APPVIEW.BeginInvoke(New Session_LaunchProgram_Changed_Delegate(AddressOf Session_LaunchProgram_Changed), args)
            Exit Sub
        End If
        ' Sessions is keyed by the session id as a string; events for sessions not in that
        ' dictionary are ignored.
        If APPMODEL.Sessions.ContainsKey(a_pSession.SessionId.ToString) = False Then Exit Sub
        If APPMODEL.FilePrgTarget Is APPMODEL.Sessions(a_pSession.SessionId.ToString) Then
            If a_StateOperation = STM.Enums.StateOperation.Create Then
                APPLOG.WriteLine("-> Program launch changed    Target: Session  ID: " & a_pSession.SessionId.ToString & "  Program: " & a_strName & "  State: LAUNCHED")
            Else
                APPLOG.WriteLine("-> Program launch changed    Target: Session  ID: " & a_pSession.SessionId.ToString & "  Program: " & a_strName & "  State: CLOSED")
            End If
            APPMODEL.Controller.LaunchedProgramsChanged()
        End If
    End Sub

    ''' <summary>
    ''' Classroom-wide changes always refresh the launched-program view once a target is set,
    ''' without comparing it to the target.
    ''' </summary>
    Private Sub Classroom_LaunchProgram_Changed(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_strName As String, _
                                                ByVal a_pValue As STM.Objects.IStateList, ByVal a_StateOperation As STM.Enums.StateOperation)
        If APPMODEL.ApplicationShuttingDown Then Exit Sub
        If APPMODEL.FilePrgTarget Is Nothing Then Exit Sub
        If APPVIEW.InvokeRequired Then
            Dim args(3) As Object
            args(0) = a_pClassRoom
            args(1) = a_strName
            args(2) = a_pValue
            args(3) = a_StateOperation
            APPVIEW.BeginInvoke(New Classroom_LaunchProgram_Changed_Delegate(AddressOf Classroom_LaunchProgram_Changed), args)
            Exit Sub
        End If
        If a_StateOperation = STM.Enums.StateOperation.Create Then
            APPLOG.WriteLine("-> Program launch changed    Target: All  Program: " & a_strName & "  State: LAUNCHED")
        Else
            APPLOG.WriteLine("-> Program launch changed    Target: All  Program: " & a_strName & "  State: CLOSED")
        End If
        APPMODEL.Controller.LaunchedProgramsChanged()
    End Sub

#End Region

    ''' <summary>
    ''' Keeps the session files view in step with documents opened or closed in a session. The file
    ''' name comes from a_pValue.Type, and only Create and Remove are handled; other operations
    ''' change nothing.
    ''' </summary>
    Private Sub Session_LaunchFile_Changed(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pSession As STM.Objects.ISession, _
                                           ByVal a_strName As String, ByVal a_pValue As STM.Objects.IStateList, _
                                           ByVal a_StateOperation As STM.Enums.StateOperation)
        If APPMODEL.ApplicationShuttingDown Then Exit Sub
        ' This handler is gated on SessionFilesTarget rather than FilePrgTarget.
        If APPMODEL.SessionFilesTarget Is Nothing Then Exit Sub
        If APPVIEW.InvokeRequired Then
            Dim args(4) As Object
            args(0) = a_pClassRoom
            args(1) = a_pSession
            args(2) = a_strName
            args(3) = a_pValue
            args(4) = a_StateOperation
            APPVIEW.BeginInvoke(New Session_LaunchFile_Changed_Delegate(AddressOf Session_LaunchFile_Changed), args)
            Exit Sub
        End If
        If APPMODEL.Sessions.ContainsKey(a_pSession.SessionId.ToString) = False Then Exit Sub
        If a_StateOperation = STM.Enums.StateOperation.Create Then
            ' Only names with a directory separator after position 0 are logged, e.g. C:\a.doc is
            ' logged but a.doc is not; the view is updated either way.
            If CStr(a_pValue.Type).LastIndexOf(Path.DirectorySeparatorChar) > 0 Then
                APPLOG.WriteLine("-> File launched to session  ID: " & a_pSession.SessionId.ToString & "  File: " & CStr(a_pValue.Type))
            End If
            If APPMODEL.Controller.SessionFilesView IsNot Nothing Then
                APPMODEL.Controller.SessionFilesView.UpdateLaunchedFiles(True, CStr(a_pValue.Type), a_pSession.SessionId.ToString)
            End If
        End If
        ' Remove passes False to UpdateLaunchedFiles to drop the file from the view; Create above
        ' passes True.
        If a_StateOperation = STM.Enums.StateOperation.Remove Then
            If CStr(a_pValue.Type).LastIndexOf(Path.DirectorySeparatorChar) > 0 Then
                APPLOG.WriteLine("-> File closed from session  ID: " & a_pSession.SessionId.ToString & "  File: " & CStr(a_pValue.Type))
            End If
            If APPMODEL.Controller.SessionFilesView IsNot Nothing Then
                APPMODEL.Controller.SessionFilesView.UpdateLaunchedFiles(False, CStr(a_pValue.Type), a_pSession.SessionId.ToString)
            End If
        End If
    End Sub

#End Region

#Region "Share Folder Handlers"

#End Region

End Class
