' Reads program settings from HKEY_LOCAL_MACHINE and writes string values back to it. Most
' properties pass a value name, a default and sometimes a range to ReadDwordValueFromSettings or
' ReadStringValueFromSettings. Those forward to the ...FromKey readers with BRAND.REGKEY_SETTINGS
' as the key. Shared helpers list subkeys, look up Windows App Paths entries, load
' content-extension entries into clsContent and copy a connection key into a PropertyBag. Each
' reader opens its key, reads, and closes the key in Finally. Registry exceptions named in the
' Catch blocks never reach the caller, who gets a default, Nothing, False or an empty bag instead.
Option Strict On
Option Explicit On 

'
'Description   : Class to access registry data
'

Imports System.IO
Imports System.Security.AccessControl
Imports Win32Security = Win32SecWrapper.Security

''' <summary>
''' Holds no cache. Every property Get opens the registry again, so a changed registry value shows
''' up on the next read without restarting.
''' </summary>
Public Class clsRegLocalMachine

	Private ReadOnly Property RegKeyCMCSettings As String
		Get
			' Builds a key path by appending \CMC to the shared-components root returned by
			' CMCCommonDefs; no registry access happens here.
			Return CMCCommon.CMCCommonDefs.GetSharedComponentsRegistryRoot & "\CMC"
		End Get
	End Property

	'These values are set when properties are called
	Private m_iApplicationMode As Integer
    Public ReadOnly Property ApplicationMode() As Integer
        Get
			' The allowed range is APPMODE_TUTOR..APPMODE_DLI_TECH, and anything outside it is
			' replaced by APPMODE_DEF. The range test assumes those two constants hold the lowest
			' and highest valid modes.
			m_iApplicationMode = ReadDwordValueFromSettings(REGVAL_APPMODE, modMain.BRAND.APPMODE_DEF, modMain.BRAND.APPMODE_TUTOR, modMain.BRAND.APPMODE_DLI_TECH)
			Return m_iApplicationMode
        End Get
    End Property

    Public ReadOnly Property InstallVersion() As String
        Get
            Dim sInstallVersion As String = ReadStringValueFromSettings("InstallVersion", "")
            If sInstallVersion.Length = 0 Then
                ' If the registry has no InstallVersion, or holds an empty one, the file version
                ' of the running assembly is used instead.
                sInstallVersion = Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileVersion
            End If
            Dim dummy As New System.Version(sInstallVersion)
            Return dummy.Major & "." & dummy.Minor
        End Get
    End Property

    Public ReadOnly Property InstalledProduct() As String
        Get
            Return ReadStringValueFromSettings("InstalledProduct", "")
        End Get
    End Property

    Public ReadOnly Property InstallationType() As String
        Get
            Return ReadStringValueFromSettings("InstallationType", "standard")
        End Get
    End Property


	'These strings are set when properties are called
	Private m_sContext As String
    Public ReadOnly Property Context() As String
        Get
			m_sContext = ReadStringValueFromSettings(REGVAL_CONTEXT, "")
			Return m_sContext
        End Get
    End Property
	Private m_sCulture As String
	Public ReadOnly Property Culture() As String
		Get
			m_sCulture = ReadStringValueFromSettings("Culture", "")
			Return m_sCulture
		End Get
	End Property

    ''' <summary>
    ''' Shared and independent of the settings key. It reports True only when the
    ''' Examination\Settings key under the study registry root can be opened; no values under it are
    ''' read.
    ''' </summary>
    Public Shared ReadOnly Property ExamWizardInstalled() As Boolean
        Get
            Dim bExamWizInstalled As Boolean
            Dim regKey As Microsoft.Win32.RegistryKey = Nothing
            Try
                ' OpenSubKey returns Nothing for a missing key instead of throwing. An exception
                ' caught below leaves bExamWizInstalled at its default False.
                regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(CMCCommon.CMCCommonDefs.GetStudyRegistryRoot & "\Examination\Settings")
                If Not regKey Is Nothing Then
                    bExamWizInstalled = True
                End If
            Catch ex As NullReferenceException
            Catch ex As ArgumentNullException
            Catch ex As ArgumentException
            Catch ex As ObjectDisposedException
            Catch ex As Security.SecurityException
            Catch ex As IO.IOException
            Catch ex As UnauthorizedAccessException
            Finally
                If Not regKey Is Nothing Then regKey.Close()
            End Try

            ExamWizardInstalled = bExamWizInstalled
        End Get
    End Property

    Private m_sInstallDate As String
    Public ReadOnly Property InstallDate() As String
        Get
            m_sInstallDate = ReadStringValueFromSettings(REGVAL_INSTALLDATE, "")
            Return m_sInstallDate
        End Get
    End Property

    Private m_iLicenseMode As Integer
    Public ReadOnly Property LicenseMode() As Integer
        Get
            ' Valid stored values are 0 and 1. A missing key or any other value returns -1. The
            ' default -1 is below the minimum 0, so a fallback is also logged as out of range
            ' before -1 is returned.
            m_iLicenseMode = ReadDwordValueFromSettings(REGVAL_LICENSE_MODE, -1, 0, 1)  ' -1 = default
            Return m_iLicenseMode
        End Get
    End Property

    Private m_iLicenseTimeOutInterval As Integer
    Public ReadOnly Property LicenseTimeOut() As Integer
        Get
            ' The timeout must be 1000..300000. A stored 500 is logged and replaced by 20000.
            m_iLicenseTimeOutInterval = CInt(ReadDwordValueFromSettings(REGVAL_LICENSE_TIMEOUT, 20000, 1000, 300000))
            Return m_iLicenseTimeOutInterval
        End Get
    End Property

    Private m_iLocalStreamer As Integer
    Public ReadOnly Property LocalStreamer() As Integer
        Get
            m_iLocalStreamer = CInt(ReadDwordValueFromSettings(REGVAL_LOCAL_STREAMER, 0, 0, 1))
            Return m_iLocalStreamer
        End Get
    End Property

    Private m_sPassword As String = Nothing
    Public ReadOnly Property Password() As String
        Get
            ' A Nothing default passes through CStr as Nothing and skips environment-variable
            ' expansion, so callers must handle a Nothing result when the value is absent.
            m_sPassword = ReadStringValueFromSettings(REGVAL_PASSWORD, Nothing)
            Return m_sPassword
        End Get
    End Property

    Private m_iProcessorAffinity As Integer
    Public ReadOnly Property ProcessorAffinity() As Integer
        Get
            ' Any non-negative value is accepted. A DWORD above 0x7FFFFFFF comes back from .NET as
            ' a negative Int32, fails the range test and falls back to 1.
            m_iProcessorAffinity = ReadDwordValueFromSettings("ProcessorAffinity", 1, 0, Integer.MaxValue)
            Return m_iProcessorAffinity
        End Get
    End Property


    Private m_iUpdateMode As Integer
    Public ReadOnly Property UpdateMode() As Integer
        Get
            m_iUpdateMode = CInt(ReadDwordValueFromSettings(REGVAL_UPDATE_MODE, 0, 0, 1))
            Return m_iUpdateMode
        End Get
    End Property

	Private m_sServer As String
	Public ReadOnly Property Server() As String
		Get
			m_sServer = ReadStringValueFromSettings(REGVAL_SERVER, "localhost")
			Return m_sServer
		End Get
	End Property

	Private m_iSnapShotInterval As Integer
	Public ReadOnly Property SnapShotInterval() As Integer
		Get
			' A stored value below 5000 or above 3600000 falls back to 6000.
			m_iSnapShotInterval = CInt(ReadDwordValueFromSettings("SnapShotInterval", 6000, 5000, 3600000))
			Return m_iSnapShotInterval
		End Get
    End Property

    Private m_sStudentInstallPath As String
    Public ReadOnly Property StudentInstallPath() As String
        Get
            m_sStudentInstallPath = ReadStringValueFromSettings("StudentInstallPath", "")
            Return m_sStudentInstallPath
        End Get
    End Property
    Private m_sStudentUpdatePackage As String
    Public ReadOnly Property StudentUpdatePackage() As String
        Get
            m_sStudentUpdatePackage = ReadStringValueFromSettings(REGVAL_STUDUPDATE_PACKAGE, "")
			Return m_sStudentUpdatePackage
		End Get
	End Property
	Private m_sStudentUpdateArguments As String
	Public ReadOnly Property StudentUpdateArguments() As String
		Get
			m_sStudentUpdateArguments = ReadStringValueFromSettings(REGVAL_STUDUPDATE_ARGS, "")
			Return m_sStudentUpdateArguments
		End Get
	End Property
	Private m_sStudentUpdateServerAddress As String
	Public ReadOnly Property StudentUpdateServerAddress() As String
		Get
			m_sStudentUpdateServerAddress = ReadStringValueFromSettings(REGVAL_STUDUPDATE_ADDRESS, "")
			Return m_sStudentUpdateServerAddress
		End Get
	End Property

    Public ReadOnly Property StudyServerPath() As String
        Get
            ' Reads the Path value of the StudyServer.exe App Paths entry under HKLM. It falls
            ' back to an empty string, not Nothing, when the entry or value is missing.
            Return ReadStringValueFromKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\StudyServer.exe", "Path", "")
        End Get
    End Property

	''' <summary>
	''' All TEM time properties share the lower bound 10 and have no practical upper bound. The
	''' defaults are 180, or 240 for the impromptu read and comment prepare times.
	''' </summary>
	Public ReadOnly Property TEMDialogRecordTime() As Integer
		Get
			Return ReadDwordValueFromSettings(REGVAL_TEM_DIALOGRECORDTIME, 180, 10, Integer.MaxValue)
		End Get
	End Property
	Public ReadOnly Property TEMDialogReadTime() As Integer
		Get
			Return ReadDwordValueFromSettings(REGVAL_TEM_DIALOGREADTIME, 180, 10, Integer.MaxValue)
		End Get
	End Property
	Public ReadOnly Property TEMRetellRecordTime() As Integer
		Get
			Return ReadDwordValueFromSettings(REGVAL_TEM_RETELLRECORDTIME, 180, 10, Integer.MaxValue)
		End Get
	End Property
	Public ReadOnly Property TEMImpromptuRecordTime() As Integer
		Get
			Return ReadDwordValueFromSettings(REGVAL_TEM_IMPROMPTURECORDTIME, 180, 10, Integer.MaxValue)
		End Get
	End Property
	Public ReadOnly Property TEMImpromptuReadTime() As Integer
		Get
			Return ReadDwordValueFromSettings(REGVAL_TEM_IMPROMPTUREADTIME, 240, 10, Integer.MaxValue)
		End Get
	End Property
	Public ReadOnly Property TEMCommentPrepareTime() As Integer
		Get
			Return ReadDwordValueFromSettings(REGVAL_TEM_COMMENTPREPARETIME, 240, 10, Integer.MaxValue)
		End Get
	End Property
	Public ReadOnly Property TEMCommentRecordTime() As Integer
		Get
			Return ReadDwordValueFromSettings(REGVAL_TEM_COMMENTRECORDTIME, 180, 10, Integer.MaxValue)
		End Get
	End Property


	Private m_iThumbNailStartDelay As Integer
	Public ReadOnly Property ThumbNailStartDelay() As Integer
		Get
			m_iThumbNailStartDelay = CInt(ReadDwordValueFromSettings("ThumbNailStartDelay", 200, 10, Integer.MaxValue))
			Return m_iThumbNailStartDelay
		End Get
	End Property

	Private m_iThumbNailInterval As Integer
	Public ReadOnly Property ThumbNailInterval() As Integer
		Get
			' Registry value names are matched case-insensitively, so "ThumbnailInterval" finds
			' the same value as any other casing. The range and default are the same as for
			' SnapShotInterval.
			m_iThumbNailInterval = CInt(ReadDwordValueFromSettings("ThumbnailInterval", 6000, 5000, 3600000))
			Return m_iThumbNailInterval
		End Get
	End Property

    Private m_iThumbNailMode As Integer
    Public ReadOnly Property ThumbNailMode() As Integer
        Get
            ' Values 0..4 are accepted. Anything else, or a missing value, falls back to the
            ' TutorCommon ThumbNailModeDefault constant.
            m_iThumbNailMode = CInt(ReadDwordValueFromSettings("ThumbnailMode", BrandPridelio.TutorCommon.Constant.ThumbNailModeDefault, 0, 4))
            Return m_iThumbNailMode
        End Get
    End Property


    Private m_iTutLogMode As Integer
    Public ReadOnly Property TutorLoginMode() As Integer
        Get
            m_iTutLogMode = CInt(ReadDwordValueFromSettings("TutorLoginMode", 0, 0, 1))
            Return m_iTutLogMode
        End Get
    End Property

    Private m_sTutConfPath As String
    Public ReadOnly Property TutorConfPath() As String
        Get
            ' The default path is APPSETTINGS.Folder, a directory separator and
            ' BRAND.DEFAULT_TUTOR_CONFFILE_PATH. A stored value is returned after
            ' environment-variable expansion.
            m_sTutConfPath = ReadStringValueFromSettings("TutorConfPath", APPSETTINGS.Folder & System.IO.Path.DirectorySeparatorChar & BRAND.DEFAULT_TUTOR_CONFFILE_PATH)
            Return m_sTutConfPath
        End Get
    End Property


    Private m_iUtilsFlag As Integer
    Public ReadOnly Property UtilsFlag() As Integer
        Get
            m_iUtilsFlag = CInt(ReadDwordValueFromSettings("Utils", 0, 0, Integer.MaxValue))
            Return m_iUtilsFlag
        End Get
    End Property

    Private m_sWebUserClub As String
    Public ReadOnly Property WebUserClub() As String
        Get
            m_sWebUserClub = ReadStringValueFromSettings(REGVAL_WEBUSERCLUB, BRAND.DEFAULT_WEBUSERCLUB)
            Return m_sWebUserClub
        End Get
    End Property

    Private m_sWebCompany As String
    Public ReadOnly Property WebCompany() As String
        Get
            m_sWebCompany = ReadStringValueFromSettings(REGVAL_WEBCOMPANY, BRAND.DEFAULT_WEBCOMPANY)
            Return m_sWebCompany
        End Get
    End Property

    Private m_sWebModuleCheck As String
    Public ReadOnly Property WebModuleCheck() As String
        Get
            m_sWebModuleCheck = ReadStringValueFromSettings(REGVAL_WEBMODULECHECK, BRAND.DEFAULT_WEBMODULECHECK)
            Return m_sWebModuleCheck
        End Get
    End Property

    Private m_iQuickTimeVersion As Integer
    Public ReadOnly Property QuickTimeMajorVersion() As Integer
        Get
            ' Reads the DWORD from the QuickTime key rather than the settings key. 0 means the
            ' value is absent or the key is missing.
            m_iQuickTimeVersion = CInt(ReadDwordValueFromKey(REGKEY_QUICKTIME, REGVAL_QUICKTIME_VERSION, 0, 0, Integer.MaxValue))
            If m_iQuickTimeVersion > 0 Then
                ' Formats the version as upper-case hex without leading zeros. For example,
                ' 0x07600000 becomes "7600000".
                Dim sQTV As String = String.Format("{0:X}", m_iQuickTimeVersion)
                ' Removes everything after the first character, so only the leading hex digit
                ' remains ("7600000" -> "7").
                sQTV = sQTV.Remove(1, sQTV.Length - 1)
                ' Val parses decimal text, so "7" gives 7. A leading hex digit A–F gives 0,
                ' because Val finds no digits in a letter.
                m_iQuickTimeVersion = CInt(Val(sQTV))
            End If
            Return m_iQuickTimeVersion
        End Get
    End Property

    ''' <summary>
    ''' Shared check that a key named sApplicationName exists under App Paths. When one of the
    ''' caught exceptions occurs, control leaves the Get without a Return, so the result is the
    ''' Boolean default False.
    ''' </summary>
    Public Shared ReadOnly Property IsApplicationInWindowsAppPaths(ByVal sApplicationName As String) As Boolean
        Get
            Dim regKey As Microsoft.Win32.RegistryKey = Nothing
            Try
                ' OwnExceptionHandling is set True for the duration of the registry access.
                ' Finally always sets it back to False, including after the early Return.
                APPMODEL.OwnExceptionHandling = True
                regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\" & sApplicationName)
                ' Returning from inside Try still runs Finally, which closes the key.
                Return regKey IsNot Nothing

            Catch ex As ArgumentNullException
            Catch ex As ArgumentException
            Catch ex As ObjectDisposedException
            Catch ex As IOException
            Catch ex As UnauthorizedAccessException
            Catch ex As System.Security.SecurityException

            Finally
                APPMODEL.OwnExceptionHandling = False
                If regKey IsNot Nothing Then regKey.Close()
            End Try

        End Get

    End Property

    Public ReadOnly Property IsTutorPlayerInstalled() As Boolean
        Get
            ' A demo installation counts as installed without any registry read.
            If APPMODEL.IsDemoInstallation() Then Return True

            ' The key is the settings path with every case-sensitive occurrence of "Tutor"
            ' replaced by "Student". The Identity DWORD is read there, and 0 is used when it is
            ' missing.
            Dim iIdentity As Integer = ReadDwordValueFromKey(BRAND.REGKEY_SETTINGS.Replace("Tutor", "Student"), "Identity", 0, 0, Integer.MaxValue)
            ' Only the two identity values 95 and 98 count as installed; every other value,
            ' including the fallback 0, returns False.
            Return (iIdentity.Equals(95) OrElse iIdentity.Equals(98))
        End Get
    End Property

    Private m_sOutputSoundDevice As String
    Public ReadOnly Property OutputSoundDevice() As String
        Get
            m_sOutputSoundDevice = ReadStringValueFromSettings(REGVAL_OUTPUTSOUNDDEVICE, "")
            Return m_sOutputSoundDevice
        End Get
    End Property

    Private m_sInputSoundDevice As String
    Public ReadOnly Property InputSoundDevice() As String
        Get
            m_sInputSoundDevice = ReadStringValueFromSettings(REGVAL_INPUTSOUNDDEVICE, "")
            Return m_sInputSoundDevice
        End Get
    End Property

    Private m_sStereoMixSoundDevice As String
    Public ReadOnly Property StereoMixSoundDevice() As String
        Get
            m_sStereoMixSoundDevice = ReadStringValueFromSettings(REGVAL_STEREOMIXSOUNDDEVICE, "")
            Return m_sStereoMixSoundDevice
        End Get
    End Property

    Private m_sLineInSoundDevice As String
    Public ReadOnly Property LineInSoundDevice() As String
        Get
            m_sLineInSoundDevice = ReadStringValueFromSettings(REGVAL_LINEINSOUNDDEVICE, "")
            Return m_sLineInSoundDevice
        End Get
    End Property

    Private m_iMultiStudent As Integer
    Public ReadOnly Property MultiStudent() As Integer
        Get
            m_iMultiStudent = CInt(ReadDwordValueFromSettings(REGVAL_MULTISTUDENT, 0, 0, 1))
            Return m_iMultiStudent
        End Get
    End Property

	Public ReadOnly Property TTSExamplesFolder() As String
		Get
			Return ReadStringValueFromSettings(REGVAL_TTSEXAMPLESFOLDER, "")
		End Get
	End Property
#Region "REGISTRY_IO"
    ' Registry Keys under HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths
	Private Const RegValueNameServer As String = "CrossroadName"
	''' <summary>
	''' Used by GetAppPathByName to enumerate application entries. Other methods build the same path
	''' from literals.
	''' </summary>
	Private Const REGKEY_APPPATHS As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths"

    ' Registry Value Names real or derived from global settings (c/f Tutorconf.xml files)
    Private Const REGVAL_LOCAL_STREAMER As String = "LocalStreamer"
    Private Const REGVAL_LICENSE_MODE As String = "LicenseMode"
    Private Const REGVAL_LICENSE_TIMEOUT As String = "LicenseTimeOut"
	Private Const REGVAL_UPDATE_MODE As String = "UpdateMode"
	Private Const REGVAL_MULTISTUDENT As String = "Multistudent"
    Private Const REGVAL_PASSWORD As String = "Password"
    Private Const REGVAL_STUDUPDATE_PACKAGE As String = "StudentUpdatePackage"
	Private Const REGVAL_STUDUPDATE_ARGS As String = "StudentUpdateArguments"
	Private Const REGVAL_STUDUPDATE_ADDRESS As String = "StudentUpdateServerAddress"
    Private Const REGVAL_INSTALLDATE As String = "InstallDate"
    Private Const REGVAL_APPMODE As String = "ApplicationMode"
    Private Const REGVAL_CONTEXT As String = "Context"
    Private Const REGVAL_SERVER As String = "Server"

    Private Const REGVAL_CONTENT_DESCRIPTION As String = "Description"
    Private Const REGVAL_CONTENT_LABEL As String = "Activity label"
    Private Const REGVAL_CONTENT_TYPE As String = "Type"
    Private Const REGVAL_CONTENT_URL As String = "ContentURL"

    Private Const REGVAL_OUTPUTSOUNDDEVICE As String = "OutputSoundDevice"
    Private Const REGVAL_INPUTSOUNDDEVICE As String = "InputSoundDevice"
    Private Const REGVAL_STEREOMIXSOUNDDEVICE As String = "StereoMixSoundDevice"
    Private Const REGVAL_LINEINSOUNDDEVICE As String = "LineInSoundDevice"

    Private Const REGKEY_QUICKTIME As String = "SOFTWARE\Apple Computer, Inc.\QuickTime"
    Private Const REGVAL_QUICKTIME_VERSION As String = "Version"

    Private Const REGVAL_WEBCOMPANY As String = "WebCompany"
    Private Const REGVAL_WEBUSERCLUB As String = "WebUserClub"
    Private Const REGVAL_WEBMODULECHECK As String = "WebRegister"

    Private Const REGVAL_LASTTUTOR As String = "LastTutor"

    '' TEM test times
    Private Const REGVAL_TEM_RETELLRECORDTIME As String = "TEMRetellRecordTime"
    Private Const REGVAL_TEM_IMPROMPTURECORDTIME As String = "TEMImpromptuRecordTime"
    Private Const REGVAL_TEM_IMPROMPTUREADTIME As String = "TEMImpromptuReadTime"
    Private Const REGVAL_TEM_DIALOGREADTIME As String = "TEMDialogReadTime"
    Private Const REGVAL_TEM_DIALOGRECORDTIME As String = "TEMDialogRecordTime"
    Private Const REGVAL_TEM_COMMENTPREPARETIME As String = "TEMCommentPrepareTime"
    Private Const REGVAL_TEM_COMMENTRECORDTIME As String = "TEMCommentRecordTime"

    Private Const REGVAL_TTSEXAMPLESFOLDER As String = "TTSExamplesFolder"
#End Region

    ''' <summary>
    ''' Instance field used by ReadStringValueFromKey to expand environment variables. This is why
    ''' the string readers are instance methods and the DWORD readers can be Shared.
    ''' </summary>
    Private EnvirParser As New EnvironmentVariableParser.Parser

    ''' <summary>
    ''' Copies every value of the key BRAND.REGKEY_SETTINGS\aConn\aUtil into a PropertyBag keyed by
    ''' value name. The values keep the object types the registry returns.
    ''' </summary>
    <CLSCompliant(False)>
    Public Overloads Function GetConnectionSettings(ByVal aConn As String, ByVal aUtil As String) As STM.Objects.PropertyBag
        ' Created first so that a missing key or a caught exception still returns an empty bag,
        ' never Nothing.
        Dim connSettings As New STM.Objects.PropertyBag
        Dim key As Microsoft.Win32.RegistryKey = Nothing
        Try
            APPMODEL.OwnExceptionHandling = True
            key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(BRAND.REGKEY_SETTINGS & "\" & aConn & "\" & aUtil)
            If key Is Nothing Then
                ' The Return inside Try still runs Finally, which resets OwnExceptionHandling.
                Return connSettings
            End If
            ' If a caught exception occurs part-way through the loop, the bag keeps the values
            ' added so far and is returned with them.
            For Each strName As String In key.GetValueNames
                connSettings.Add(strName, key.GetValue(strName))
            Next
        Catch ex As ArgumentNullException
        Catch ex As ArgumentException
        Catch ex As ObjectDisposedException
        Catch ex As IOException
        Catch ex As UnauthorizedAccessException
        Catch ex As System.Security.SecurityException
        Finally
            APPMODEL.OwnExceptionHandling = False
            If key IsNot Nothing Then
                key.Close()
            End If
        End Try
        Return connSettings
    End Function

    ''' <summary>
    ''' Reads one content-extension entry under BRAND.REGKEY_CONTENTEXTENSIONS into a new
    ''' clsContent. Missing text values become empty strings and a missing Type becomes 0.
    ''' </summary>
    Public Overloads Shared Function GetContent(ByVal sRegKey As String) As clsContent
        Dim regKey As Microsoft.Win32.RegistryKey = Nothing
        ' The function's return variable starts as a fresh object so the field assignments below
        ' can fill it directly.
        GetContent = New clsContent
		Try
			regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(BRAND.REGKEY_CONTENTEXTENSIONS & "\" & sRegKey)
			If regKey Is Nothing Then
				' A missing key returns Nothing, not an empty clsContent, so callers must test for
				' Nothing.
				GetContent = Nothing
				Exit Function
			End If

			GetContent.Description = CStr(regKey.GetValue(REGVAL_CONTENT_DESCRIPTION, ""))
			GetContent.Label = CStr(regKey.GetValue(REGVAL_CONTENT_LABEL, ""))
			' CInt converts the stored Type value. Each caught exception sets the result to
			' Nothing, which discards any fields already filled.
			GetContent.Type = CInt(regKey.GetValue(REGVAL_CONTENT_TYPE, 0))
			GetContent.ContentURL = CStr(regKey.GetValue(REGVAL_CONTENT_URL, ""))
        Catch ex As NullReferenceException
            GetContent = Nothing
        Catch ex As ArgumentNullException
            GetContent = Nothing
        Catch ex As ArgumentException
            GetContent = Nothing
        Catch ex As ObjectDisposedException
            GetContent = Nothing
        Catch ex As Security.SecurityException
            GetContent = Nothing
		Catch ex As IOException
			GetContent = Nothing
		Catch ex As UnauthorizedAccessException
			GetContent = Nothing
		Finally
			If Not regKey Is Nothing Then regKey.Close()
		End Try
    End Function

    ''' <summary>
    ''' Returns the names of the direct subkeys of BRAND.REGKEY_SETTINGS, or Nothing when the key is
    ''' missing or one of the caught exceptions occurs.
    ''' </summary>
    Public Overloads Shared Function GetBranchNames() As String()
        Dim regKey As Microsoft.Win32.RegistryKey = Nothing

        Try
            regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(BRAND.REGKEY_SETTINGS)
            If regKey Is Nothing Then
                GetBranchNames = Nothing
                Exit Function
            End If
            ' Exit Function skips the fallback assignment below. Finally still closes the key
            ' first.
            GetBranchNames = regKey.GetSubKeyNames
            Exit Function
        Catch ex As ArgumentNullException
        Catch ex As ArgumentException
        Catch ex As ObjectDisposedException
        Catch ex As IOException
        Catch ex As UnauthorizedAccessException
        Catch ex As Security.SecurityException
        Finally
            If Not regKey Is Nothing Then regKey.Close()
        End Try

        ' Reached only after a caught exception.
        GetBranchNames = Nothing
    End Function

    ''' <summary>
    ''' Finds the App Paths entry whose name matches sAppName ignoring case and surrounding spaces.
    ''' It returns its default value through sFilePath with all double quotes removed. The result is
    ''' True only when such an entry with a default value exists.
    ''' </summary>
    Public Shared Function GetAppPathByName(ByVal sAppName As String, ByRef sFilePath As String) As Boolean

        If sAppName Is Nothing Then Return False
        ' sFilePath is ByRef but must not be Nothing on entry. Passing Nothing returns False
        ' before any registry access.
        If sFilePath Is Nothing Then Return False

        Dim regKey As Microsoft.Win32.RegistryKey = Nothing

        Try

            regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(REGKEY_APPPATHS)
            If regKey Is Nothing Then
                APPLOG.WriteLine("Registry branch SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths not exists. !!!! ")
                Return False
            End If

            Dim i, j As Integer
            Dim appNames() As String = regKey.GetSubKeyNames

            For i = 0 To appNames.Length - 1
                ' The search term is trimmed and both sides are upper-cased invariantly. For
                ' example, " Study.exe " matches a key named study.exe.
                If appNames(i).ToUpperInvariant.Equals(sAppName.Trim.ToUpperInvariant) Then
                    Dim apppathRegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\" & appNames(i))

                    If apppathRegKey IsNot Nothing Then
                        ' GetValue(Nothing) reads the key's unnamed default value. Nothing comes
                        ' back when that value does not exist.
                        Dim defaultValue As Object = apppathRegKey.GetValue(Nothing, Nothing)
                        apppathRegKey.Close()
                        ' When the default value is missing, sFilePath is left as Nothing and the
                        ' loop goes on. The method can then return False with the caller's
                        ' variable changed to Nothing.
                        sFilePath = If(defaultValue Is Nothing, Nothing, defaultValue.ToString)

                        If Not sFilePath Is Nothing Then
                            Dim filePathWithoutQuotes As String = ""
                            ' Copies every character except the double quote. For example,
                            ' "C:\Program Files\App\app.exe" wrapped in quotes becomes the path
                            ' without the quotes.
                            For j = 0 To CType(sFilePath.ToCharArray, System.Array).Length - 1
                                If Not CType(sFilePath.ToCharArray, System.Array).GetValue(j).Equals(""""c) Then
                                    filePathWithoutQuotes &= CType(sFilePath.ToCharArray, System.Array).GetValue(j).ToString
                                End If
                            Next
                            sFilePath = filePathWithoutQuotes
                            ' The Return from inside Try still runs Finally, which closes the App
                            ' Paths key.
                            Return True
                        End If
                    End If
                End If
            Next
        Catch ex As ArgumentNullException
        Catch ex As ArgumentException
        Catch ex As ObjectDisposedException
        Catch ex As IOException
        Catch ex As UnauthorizedAccessException
        Catch ex As Security.SecurityException
        Finally
            If Not regKey Is Nothing Then regKey.Close()
        End Try

        ' Reached when no name matches, when no matching entry has a default value, or after a
        ' caught exception.
        Return False
    End Function

    ''' <summary>
    ''' Lists the subkey names of any HKLM path. It returns Nothing both for a missing key and for a
    ''' caught exception, so callers cannot tell these cases apart.
    ''' </summary>
    Public Overloads Shared Function GetSubKeyNames(ByVal sKey As String) As String()
        Dim regKey As Microsoft.Win32.RegistryKey = Nothing
        Try
            regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sKey)
            If regKey Is Nothing Then
                Return Nothing
            End If
            Return regKey.GetSubKeyNames
        Catch ex As ArgumentNullException
            Return Nothing
        Catch ex As ArgumentException
            Return Nothing
        Catch ex As ObjectDisposedException
            Return Nothing
        Catch ex As IOException
            Return Nothing
        Catch ex As UnauthorizedAccessException
            Return Nothing
        Catch ex As Security.SecurityException
            Return Nothing
        Finally
            If Not regKey Is Nothing Then regKey.Close()
        End Try
    End Function


    ''' <summary>
    ''' Shortcut that reads from BRAND.REGKEY_SETTINGS. Being Shared, it can be called without an
    ''' instance.
    ''' </summary>
    Public Shared Overloads Function ReadDwordValueFromSettings(ByVal sValueName As String, ByVal iDefaultValue As Integer, ByVal iMinValue As Integer, ByVal iMaxValue As Integer) As Integer
        Return ReadDwordValueFromKey(BRAND.REGKEY_SETTINGS, sValueName, iDefaultValue, iMinValue, iMaxValue)
    End Function

    ''' <summary>
    ''' Opens sKey read-only under HKLM and reads one value. Every failure is turned into
    ''' iDefaultValue. The range check at the end applies to every outcome, including the default
    ''' itself.
    ''' </summary>
    Public Shared Overloads Function ReadDwordValueFromKey(ByVal sKey As String, ByVal sValueName As String, ByVal iDefaultValue As Integer, ByVal iMinValue As Integer, ByVal iMaxValue As Integer) As Integer
        '
        'Description: Function to read Integer values from registry
        'Return value:
        '	Integer value read from registry or the Default Value if reading failed
        'Parameters:
        '	sValueName - To be read from the registry
        '		 iDefaultValue - May be defined by the caller and is returned in case of any problems during the reading process from the registry
        '               iMinValue - Lower bound when comparing with value from registry
        '               iMaxValue - Upper bound when comparing with value from registry

        Dim iRetVal As Integer = iDefaultValue
        Dim regKey As Microsoft.Win32.RegistryKey = Nothing

        Try
            APPMODEL.OwnExceptionHandling = True
            ' The key is opened read-only. A missing key is logged as a warning and iRetVal stays
            ' at the default.
            regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sKey)
            If regKey Is Nothing Then
                APPLOG.WriteLine(Logger.MessageLevel.mlWarning, "Reading " & sValueName & " from registry failed. Registry branch " & sKey & " cannot be found -> Default value used: " & iDefaultValue.ToString)
            Else
                ' A missing value returns the default object. CInt converts whatever the registry
                ' holds; a DWORD arrives as Int32.
                iRetVal = CInt(regKey.GetValue(sValueName, iDefaultValue))
            End If
        Catch ex As ArgumentNullException
            LogException(ex)
        Catch ex As ArgumentException
            LogException(ex)
        Catch ex As ObjectDisposedException
            LogException(ex)
        Catch ex As IOException
            LogException(ex)
        Catch ex As UnauthorizedAccessException
            LogException(ex)
        Catch ex As Security.SecurityException
            LogException(ex)
        Finally
            APPMODEL.OwnExceptionHandling = False
            If Not regKey Is Nothing Then regKey.Close()
        End Try

        ' The bounds are inclusive. For example, with the range 1000..300000, the values 1000 and
        ' 300000 pass and 999 is replaced and logged. A default that lies outside the range is
        ' still returned, after the log entry.
        If (iRetVal < iMinValue) Or (iRetVal > iMaxValue) Then
            APPLOG.WriteLine(sValueName & " in registry was out of range: " & iRetVal.ToString & " -> Default value used: " & iDefaultValue.ToString)
            iRetVal = iDefaultValue
        End If

        Return iRetVal
    End Function

    ''' <summary>
    ''' Settings-key shortcut for the string reader. It is private and tied to an instance because
    ''' the reader uses EnvirParser.
    ''' </summary>
    Private Overloads Function ReadStringValueFromSettings(ByVal sValueName As String, ByVal sDefaultValue As String) As String
        Return ReadStringValueFromKey(BRAND.REGKEY_SETTINGS, sValueName, sDefaultValue)
    End Function

    ''' <summary>
    ''' Reads a string value from an HKLM key and expands environment variables in it. A missing key
    ''' returns sDefaultValue unexpanded. A missing value returns sDefaultValue after expansion,
    ''' because GetValue hands back the default, which then goes through the parser.
    ''' </summary>
    Private Overloads Function ReadStringValueFromKey(ByVal sKey As String, ByVal sValueName As String, ByVal sDefaultValue As String) As String
        '
        'Description: Private function to read String value from registry 
        'Return value:
        '	String value read from registry or the Default Value if reading failed
        'Parameters:
        '	sKey - key to be read from the registry
        '	sDefaultValue - May be defined by the caller and is returned in case of any problems during the reading process from the registry
        '
        Dim sRetVal As String = ""
        Dim regKey As Microsoft.Win32.RegistryKey = Nothing

        Try
            APPMODEL.OwnExceptionHandling = True
            regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sKey)
            If regKey Is Nothing Then
                APPLOG.WriteLine(Logger.MessageLevel.mlWarning, "Reading " & sValueName & " from registry failed. Registry branch " & sKey & " cannot be found -> Default value used: " & sDefaultValue)
                Return sDefaultValue
            End If

            ' CStr turns a non-string registry value, such as a DWORD, into its text form.
            sRetVal = CStr(regKey.GetValue(sValueName, sDefaultValue))
            ' Substitution is skipped only for a Nothing result, which happens when both the value
            ' and the default are absent.
            If sRetVal IsNot Nothing Then sRetVal = EnvirParser.SubstituteEnvironmentVariables(sRetVal)

        Catch ex As ArgumentNullException
            LogException(ex)
            ' On a caught exception the default is returned without expansion, unlike the
            ' missing-value case above.
            sRetVal = sDefaultValue
        Catch ex As ArgumentException
            LogException(ex)
            sRetVal = sDefaultValue
        Catch ex As ObjectDisposedException
            LogException(ex)
            sRetVal = sDefaultValue
        Catch ex As IOException
            LogException(ex)
            sRetVal = sDefaultValue
        Catch ex As UnauthorizedAccessException
            LogException(ex)
            sRetVal = sDefaultValue
        Catch ex As Security.SecurityException
            LogException(ex)
            sRetVal = sDefaultValue
        Finally
            APPMODEL.OwnExceptionHandling = False
            If Not regKey Is Nothing Then regKey.Close()
        End Try
        ReadStringValueFromKey = sRetVal
    End Function

    ''' <summary>
    ''' Same contract as ReadStringValueFromKey, but it reads HKEY_CLASSES_ROOT and performs no
    ''' environment-variable expansion. It is Shared because it does not use EnvirParser.
    ''' </summary>
    Public Shared Function ReadStringValueFromCLASSES_ROOT(ByVal sKey As String, ByVal sValueName As String, ByVal sDefaultValue As String) As String
        '
        'Description: Function to read String value from registry 
        'Return value:
        '	String value read from registry or the Default Value if reading failed
        'Parameters:
        '	sKey - key to be read from the registry
        '	sDefaultValue - May be defined by the caller and is returned in case of any problems during the reading process from the registry
        '
        Dim sRetVal As String = ""
        Dim regKey As Microsoft.Win32.RegistryKey = Nothing

        Try
            APPMODEL.OwnExceptionHandling = True
            ' The False argument opens the key read-only.
            regKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(sKey, False)
            If regKey Is Nothing Then
                APPLOG.WriteLine(Logger.MessageLevel.mlWarning, "Reading " & sValueName & " from registry failed. Registry branch: ClassesRoot cannot be found -> Default value used: " & sDefaultValue)
                Return sDefaultValue
            End If
            sRetVal = CStr(regKey.GetValue(sValueName, sDefaultValue))
        Catch ex As ArgumentNullException
            LogException(ex)
            sRetVal = sDefaultValue
        Catch ex As ArgumentException
            LogException(ex)
            sRetVal = sDefaultValue
        Catch ex As ObjectDisposedException
            LogException(ex)
            sRetVal = sDefaultValue
        Catch ex As IOException
            LogException(ex)
            sRetVal = sDefaultValue
        Catch ex As UnauthorizedAccessException
            LogException(ex)
            sRetVal = sDefaultValue
        Catch ex As System.Security.SecurityException
            LogException(ex)
            sRetVal = sDefaultValue
        Finally
            APPMODEL.OwnExceptionHandling = False
            If regKey IsNot Nothing Then regKey.Close()
        End Try
        Return sRetVal
    End Function
    ''' <summary>
    ''' Writes to BRAND.REGKEY_SETTINGS. It returns True only when SetValue completes.
    ''' </summary>
    Public Overloads Shared Function WriteStringValueToSettings(ByVal sValueName As String, ByVal sValue As String) As Boolean
        Return WriteStringValueToSettings(BRAND.REGKEY_SETTINGS, sValueName, sValue)
    End Function

    ''' <summary>
    ''' CreateSubKey opens sKey with write access, creating any missing part of the path. A Nothing
    ''' sValue raises ArgumentNullException in SetValue, which is logged, and the method returns
    ''' False.
    ''' </summary>
    Public Overloads Shared Function WriteStringValueToSettings(ByVal sKey As String, ByVal sValueName As String, ByVal sValue As String) As Boolean

        Dim regKey As Microsoft.Win32.RegistryKey = Nothing
        Try
            APPMODEL.OwnExceptionHandling = True
            regKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(sKey)
            If regKey Is Nothing Then
                APPLOG.WriteLine(Logger.MessageLevel.mlWarning, "Writing " & sValueName & " to registry failed. Registry branch " & sKey & " cannot be opened for writing")
            Else
                ' A String argument is stored as a REG_SZ value, replacing any existing value of
                ' that name. Finally closes the key after the Return.
                regKey.SetValue(sValueName, sValue)
                Return True
            End If

        Catch ex As ArgumentNullException
            LogException(ex)
        Catch ex As ArgumentException
            LogException(ex)
        Catch ex As ObjectDisposedException
            LogException(ex)
        Catch ex As System.Security.SecurityException
            LogException(ex)
        Catch ex As UnauthorizedAccessException
            LogException(ex)
        Catch ex As IOException
            LogException(ex)
        Finally
            APPMODEL.OwnExceptionHandling = False
            If regKey IsNot Nothing Then
                regKey.Close()
            End If
        End Try
        ' Reached when the key could not be opened or created, or after any caught exception.
        Return False
    End Function

End Class
