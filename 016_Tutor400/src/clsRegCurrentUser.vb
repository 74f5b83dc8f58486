' Persists per-user tutor settings in the HKEY_CURRENT_USER registry hive: window state, size and
' location, several culture values, product and update flags, student identity and a licence
' display flag. Each property getter re-reads the registry through the shared Read helpers, and
' each setter writes straight through via the Write helpers. The member fields therefore only hold
' the last value seen and are never relied on as a cache. Two-argument helper overloads target the
' key from BRAND.REGKEY_SETTINGS, while three-argument ones take an explicit key for the student,
' shared-component, whiteboard and browser branches. The helpers catch registry errors and log
' them, so a missing key or denied access yields a default or a skipped write rather than an
' exception.
Imports Microsoft.Win32
Imports CMCCommon

Public Class clsRegCurrentUser

#Region "Member variables"
    ''' <summary>
    ''' Backing fields for the properties below; each getter overwrites its field with a fresh
    ''' registry read and each setter stores its value before writing it, so no field carries
    ''' meaning between calls.
    ''' </summary>
    Private m_iClientUpdateRequest As Int32
    Private m_iMonitorInputLine As Int32
    Private m_iWinState As Int32
    Private m_pntLocation As Point
    Private m_Size As Size
    Private m_sCulture As String
    Private m_InstalledProduct As String
    Private m_sBrowserCulture As String
    Private m_sResourcePath As String
    Private m_sTutorFilesPath As String = ""

#Region "Student"
    Private m_iStudentIdentity As Int32
#End Region

#End Region

#Region "Constants"
    ''' <summary>
    ''' Registry value names; the key each lives under is chosen per call, mostly the settings key
    ''' from BRAND.REGKEY_SETTINGS.
    ''' </summary>
    Private Const REGVAL_TUTORFILES_PATH As String = "TutorFilesPath"
    Private Const REGVAL_WINSTATE As String = "WinState"
    Private Const REGVAL_LOCATION As String = "Location"
    Private Const REGVAL_SIZE As String = "Size"
    Private Const REGVAL_RESOURCEPATH As String = "ResourcePath"
    Private Const REGVAL_IDENTITY As String = "Identity"
    Private Const REGVAL_LICENCELIMITED As String = "ShowLicenseInfo"
#End Region

#Region "Properties"


    ''' <summary>
    ''' Key paths are built on each access by appending a subkey name to a root from CMCCommonDefs;
    ''' REGKEY_SHAREDCOMPONENTS is the bare shared-components root itself.
    ''' </summary>
    Private ReadOnly Property REGKEY_STUDENT As String
        Get
            Return CMCCommonDefs.GetStudentRegistryRoot() & "\Settings"
        End Get
    End Property

    Private ReadOnly Property REGKEY_SHAREDCOMPONENTS As String
        Get
            Return CMCCommonDefs.GetSharedComponentsRegistryRoot()
        End Get
    End Property

    Private ReadOnly Property REGKEY_WHITEBOARD As String
        Get
            Return CMCCommonDefs.GetSharedComponentsRegistryRoot() & "\Whiteboard"
        End Get
    End Property

    Private ReadOnly Property REGKEY_MASTERBROWSER() As String
        Get
            Return CMCCommonDefs.GetSharedComponentsRegistryRoot() & "\Browser Control"
        End Get
    End Property

    Public Property AppWinState() As Int32
        Get
            ' Defaults to Maximized and accepts only stored values from Normal (0) to Maximized
            ' (2), which includes Minimized (1); a stored 5 or -1 falls back to Maximized.
            m_iWinState = CInt(ReadDwordValueFromSettings(REGVAL_WINSTATE, FormWindowState.Maximized, CInt(FormWindowState.Normal), CInt(FormWindowState.Maximized)))
            Return m_iWinState
        End Get
        Set
            m_iWinState = Value
            ' The setter writes the value unchecked; an out-of-range value is stored and only
            ' replaced by the default on the next read.
            WriteDwordValueToSettings(REGVAL_WINSTATE, m_iWinState)
        End Set
    End Property

    ''' <summary>
    ''' The size is stored as the text "height,width", height first. A missing value or an empty
    ''' string both count as absent, since VB treats a string compared with Nothing as equal to "".
    ''' With no usable value, or fewer than two comma-separated parts, the result is
    ''' APPVIEW.AppMaxSize.
    ''' </summary>
    Public Property AppSize() As Size
        Get
            ' Default is from the application view
            m_Size = APPVIEW.AppMaxSize
            ' Read from the registry
            Dim sSize As String = ReadStringValueFromSettings(REGVAL_SIZE, Nothing)
            ' If it exists
            If sSize <> Nothing Then
                ' Split
                Dim sSizeVal() As String = sSize.Split(CChar(","))
                ' Has two points
                If sSizeVal.Length > 1 Then
                    ' Get the height
                    Dim iHeight As Integer = CInt(Val(sSizeVal(0)))
                    ' Val reads only a leading number, so "600px" gives 600 and a non-numeric part
                    ' gives 0, which this lower clamp then raises to the minimum height. For
                    ' "600,800" the result is Height 600 and Width 800, each clamped into
                    ' AppMinSize..AppMaxSize.
                    If iHeight < APPVIEW.AppMinSize.Height Then iHeight = APPVIEW.AppMinSize.Height
                    If iHeight > APPVIEW.AppMaxSize.Height Then iHeight = APPVIEW.AppMaxSize.Height
                    m_Size.Height = iHeight
                    ' Get the width
                    Dim iWidth As Integer = CInt(Val(sSizeVal(1)))
                    If iWidth < APPVIEW.AppMinSize.Width Then iWidth = APPVIEW.AppMinSize.Width
                    If iWidth > APPVIEW.AppMaxSize.Width Then iWidth = APPVIEW.AppMaxSize.Width
                    m_Size.Width = iWidth
                End If
            End If
            Return m_Size
        End Get
        Set
            m_Size = Value
            ' Height comes first to match the order the getter splits; no clamping happens here,
            ' only on read.
            Dim sSizeString As String = m_Size.Height.ToString & "," & m_Size.Width.ToString
            WriteStringValueToSettings(REGVAL_SIZE, sSizeString)
        End Set
    End Property

    ''' <summary>
    ''' The default location centres the model's window within AppMaxSize on each axis, or pins that
    ''' axis to 0 when the window is at least as large as the area.
    ''' </summary>
    Public Property AppLocation() As Point
        Get
            ' Calculate a default location
            If APPMODEL.Size.Width >= APPVIEW.AppMaxSize.Width Then
                m_pntLocation.X = 0
            Else
                ' For a maximum width of 1920 and a model width of 1200 this gives X = 360. The
                ' division is floating point and CInt rounds a .5 result to the nearest even
                ' integer, so a gap of 721 also gives 360.
                m_pntLocation.X = CInt((APPVIEW.AppMaxSize.Width - APPMODEL.Size.Width) / 2)
            End If
            If APPMODEL.Size.Height >= APPVIEW.AppMaxSize.Height Then
                m_pntLocation.Y = 0
            Else
                m_pntLocation.Y = CInt((APPVIEW.AppMaxSize.Height - APPMODEL.Size.Height) / 2)
            End If
            ' Get value from the registry
            Dim sLocation As String = ReadStringValueFromSettings(REGVAL_LOCATION, Nothing)
            ' If it exists
            If sLocation <> Nothing Then
                ' Split
                Dim sLocV() As String = sLocation.Split(CChar(","))
                ' Has two points
                If sLocV.Length > 1 Then
                    ' Get the x
                    Dim iX As Integer = CInt(Val(sLocV(0)))
                    ' Unlike AppSize, stored coordinates are not clamped, so negative or
                    ' off-screen positions come back as written. A stored value replaces the
                    ' defaults only when it has at least two comma-separated parts.
                    m_pntLocation.X = iX
                    ' Get the y
                    Dim iY As Integer = CInt(Val(sLocV(1)))
                    m_pntLocation.Y = iY
                End If
            End If
            Return m_pntLocation
        End Get
        Set
            m_pntLocation = value
            ' X is written first, the order the getter reads back.
            Dim sLocation As String = m_pntLocation.X.ToString & "," & m_pntLocation.Y.ToString
            WriteStringValueToSettings(REGVAL_LOCATION, sLocation)
        End Set
    End Property

    Public Property BrowserCulture() As String
        Get
            ' Uses the explicit-key overload, so this Culture lives under the shared-components
            ' Browser Control key rather than the settings key; an absent value reads as an empty
            ' string.
            m_sBrowserCulture = ReadStringValueFromSettings(REGKEY_MASTERBROWSER, "Culture", "")
            Return m_sBrowserCulture
        End Get
        Set(ByVal value As String)
            m_sBrowserCulture = value
            WriteStringValueToSettings(REGKEY_MASTERBROWSER, "Culture", m_sBrowserCulture)
        End Set
    End Property

    Public WriteOnly Property PridelioSharedComponentsCulture() As String
        Set(ByVal value As String)
            ' Write-only: sets Culture directly under the shared-components root, with no getter.
            WriteStringValueToSettings(REGKEY_SHAREDCOMPONENTS, "Culture", value)
        End Set
    End Property

    Public Property Culture() As String
        Get
            ' Reads Culture from the settings key; BrowserCulture, StudentCulture,
            ' WhiteboardCulture and PridelioSharedComponentsCulture use other keys with the same
            ' value name.
            m_sCulture = ReadStringValueFromSettings("Culture", "")
            Return m_sCulture
        End Get
        Set
            m_sCulture = value
            WriteStringValueToSettings("Culture", m_sCulture)
        End Set
    End Property

    Public Property InstalledProduct() As String
        Get
            m_InstalledProduct = ReadStringValueFromSettings("InstalledProduct", "")
            Return m_InstalledProduct
        End Get
        Set
            m_InstalledProduct = value
            WriteStringValueToSettings("InstalledProduct", m_InstalledProduct)
        End Set
    End Property

    Public Property ClientUpdateRequest() As Int32
        Get
            ' Only -1 and 0 pass the range check, and -1 is also the default, so a missing value
            ' or any other stored number, such as 1, reads as -1.
            m_iClientUpdateRequest = ReadDwordValueFromSettings("ClientUpdateRequest", -1, -1, 0)
            Return m_iClientUpdateRequest
        End Get
        Set
            m_iClientUpdateRequest = value
            WriteDwordValueToSettings("ClientUpdateRequest", m_iClientUpdateRequest)
        End Set
    End Property

    Public Property MonitorInputLine As Integer
        Get
            ' Defaults to 3 and accepts 0 through 3; a stored 4 reads back as 3.
            m_iMonitorInputLine = ReadDwordValueFromSettings("MonitorInputLine", 3, 0, 3)
            Return m_iMonitorInputLine
        End Get
        Set(ByVal value As Integer)
            m_iMonitorInputLine = value
            WriteDwordValueToSettings("MonitorInputLine", m_iMonitorInputLine)
        End Set
    End Property

    Public ReadOnly Property ResourcePath() As String
        Get
            ' Read-only here: the value comes from the settings key and nothing in this class
            ' writes it.
            m_sResourcePath = ReadStringValueFromSettings(REGVAL_RESOURCEPATH, "")
            Return m_sResourcePath
        End Get
    End Property

    Public WriteOnly Property TutorFilesPathToStudentBranch() As String
        Set(ByVal value As String)
            m_sTutorFilesPath = value
            ' Targets the settings key path with every occurrence of "Tutor" replaced by "Student"
            ' (String.Replace is case-sensitive). If BRAND.REGKEY_SETTINGS lacks that exact text,
            ' the value lands in the settings key itself.
            WriteStringValueToSettings(BRAND.REGKEY_SETTINGS.Replace("Tutor", "Student"), REGVAL_TUTORFILES_PATH, value)
        End Set
    End Property

    Public WriteOnly Property StudentCulture As String
        Set(value As String)
            ' Writes Culture to the same derived student key as TutorFilesPathToStudentBranch.
            WriteStringValueToSettings(BRAND.REGKEY_SETTINGS.Replace("Tutor", "Student"), "Culture", value)
        End Set
    End Property

    Public WriteOnly Property WhiteboardCulture() As String
        Set(ByVal value As String)
            WriteStringValueToSettings(REGKEY_WHITEBOARD, "Culture", value)
        End Set
    End Property

#Region "Student"
    Public Property StudentIdentity() As Int32
        Get
            ' Reads Identity from the student Settings key; a negative stored value fails the
            ' 0..Int32.MaxValue check and becomes 0, which is also the result when the key or
            ' value is missing.
            m_iStudentIdentity = ReadDwordValueFromSettings(REGKEY_STUDENT, REGVAL_IDENTITY, 0, 0, Int32.MaxValue)
            Return m_iStudentIdentity
        End Get
        Set
            m_iStudentIdentity = value
            WriteDwordValueToSettings(REGKEY_STUDENT, REGVAL_IDENTITY, m_iStudentIdentity)
        End Set
    End Property
#End Region

    Public Property ShowLicenseLimited As Boolean
        Get
            ' The stored flag is inverted: 0 means True and 1 means False. With no value, the
            ' default 0 gives True, and anything outside 0..1, such as 2, also falls back to 0 and
            ' so to True.
            Dim ret As Integer = ReadDwordValueFromSettings(REGVAL_LICENCELIMITED, 0, 0, 1)
            Return ret.Equals(0)
        End Get
        Set(value As Boolean)
            Dim iValue = 0
            ' Writes 0 for True and 1 for False, mirroring the inverted read.
            If Not value Then iValue = 1
            WriteDwordValueToSettings(REGVAL_LICENCELIMITED, iValue)
        End Set
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' The two-argument overloads delegate to the explicit-key form, using BRAND.REGKEY_SETTINGS as
    ''' the key under HKEY_CURRENT_USER.
    ''' </summary>
    Public Shared Function ReadStringValueFromSettings(ByVal sValueName As String, ByVal sDefaultValue As String) As String
        Return ReadStringValueFromSettings(BRAND.REGKEY_SETTINGS, sValueName, sDefaultValue)
    End Function

    ''' <summary>
    ''' Opens the key read-only. GetValue returns sDefaultValue when the value name is absent, and
    ''' CStr turns a non-string value such as a DWORD into text. A missing key is logged as a
    ''' warning and each caught registry exception is logged; both cases return the default.
    ''' </summary>
    Public Shared Function ReadStringValueFromSettings(ByVal sKey As String, ByVal sValueName As String, ByVal sDefaultValue As String) As String
        Dim sValue As String = sDefaultValue
        Dim regKey As RegistryKey = Nothing
        Try
            ' The OwnExceptionHandling flag on APPMODEL is raised for the duration of the registry
            ' access and cleared in Finally, so it is reset whether the read succeeds, fails or
            ' throws.
            APPMODEL.OwnExceptionHandling = True
            regKey = Registry.CurrentUser.OpenSubKey(sKey)
            If regKey Is Nothing Then
                APPLOG.WriteLine(Logger.MessageLevel.Warning, "Reading " & sValueName & " from registry failed. Registry branch " & sKey & " cannot be found -> Default value used: " & sDefaultValue)
            Else
                sValue = CStr(regKey.GetValue(sValueName, sDefaultValue))
            End If
        Catch ex As ArgumentNullException
            LogException(ex)
            sValue = sDefaultValue
        Catch ex As ArgumentException
            LogException(ex)
            sValue = sDefaultValue
        Catch ex As ObjectDisposedException
            LogException(ex)
            sValue = sDefaultValue
        Catch ex As IO.IOException
            LogException(ex)
            sValue = sDefaultValue
        Catch ex As UnauthorizedAccessException
            LogException(ex)
            sValue = sDefaultValue
        Catch ex As Security.SecurityException
            LogException(ex)
            sValue = sDefaultValue
        Finally
            APPMODEL.OwnExceptionHandling = False
            If regKey IsNot Nothing Then
                ' Closing in Finally releases the handle on every path, including after a caught
                ' exception.
                regKey.Close()
            End If
        End Try
        Return sValue
    End Function

    Public Shared Function ReadDwordValueFromSettings(ByVal sValueName As String, ByVal iDefaultValue As Int32, ByVal iMinValue As Int32, ByVal iMaxValue As Int32) As Int32
        Return ReadDwordValueFromSettings(BRAND.REGKEY_SETTINGS, sValueName, iDefaultValue, iMinValue, iMaxValue)
    End Function

    ''' <summary>
    ''' Same pattern as the string reader, but the result, whether read or defaulted, is checked
    ''' against iMinValue..iMaxValue after the Try block. CInt converts the stored object, so a
    ''' string value holding a number also converts.
    ''' </summary>
    Public Shared Function ReadDwordValueFromSettings(ByVal sKey As String, ByVal sValueName As String, ByVal iDefaultValue As Int32, ByVal iMinValue As Int32, ByVal iMaxValue As Int32) As Int32
        Dim iValue As Int32 = iDefaultValue
        Dim regKey As RegistryKey = Nothing
        Try
            APPMODEL.OwnExceptionHandling = True
            regKey = Registry.CurrentUser.OpenSubKey(sKey)
            If regKey Is Nothing Then
                APPLOG.WriteLine(Logger.MessageLevel.Warning, "Reading " & sValueName & " from registry failed. Registry branch " & sKey & " cannot be found -> Default value used: " & iDefaultValue.ToString())
            Else
                iValue = CInt(regKey.GetValue(sValueName, iDefaultValue))
            End If
        Catch ex As ArgumentNullException
            ' These handlers only log: iValue still holds the default, because the assignment from
            ' GetValue never completed.
            LogException(ex)
        Catch ex As ArgumentException
            LogException(ex)
        Catch ex As ObjectDisposedException
            LogException(ex)
        Catch ex As IO.IOException
            LogException(ex)
        Catch ex As UnauthorizedAccessException
            LogException(ex)
        Catch ex As Security.SecurityException
            LogException(ex)
        Finally
            APPMODEL.OwnExceptionHandling = False
            If regKey IsNot Nothing Then
                regKey.Close()
            End If
        End Try
        ' The check is inclusive at both ends and runs after the handle is closed; for
        ' MonitorInputLine (range 0..3, default 3), a stored 7 is logged and replaced by 3.
        If iValue < iMinValue Or iValue > iMaxValue Then
            APPLOG.WriteLine(sValueName & " in registry was out of range: " & iValue.ToString() & " -> Default value used: " & iDefaultValue.ToString())
            iValue = iDefaultValue
        End If
        Return iValue
    End Function

    Public Shared Function WriteStringValueToSettings(ByVal sValueName As String, ByVal sValue As String) As Boolean
        Return WriteStringValueToSettings(BRAND.REGKEY_SETTINGS, sValueName, sValue)
    End Function

    ''' <summary>
    ''' CreateSubKey opens the key for writing and creates any missing part of the path, so a write
    ''' works even when the key does not yet exist. SetValue stores a String as REG_SZ; a Nothing
    ''' value makes SetValue throw ArgumentNullException, which is caught and logged.
    ''' </summary>
    Public Shared Function WriteStringValueToSettings(ByVal sKey As String, ByVal sValueName As String, ByVal sValue As String) As Boolean
        Dim regKey As RegistryKey = Nothing
        Try
            APPMODEL.OwnExceptionHandling = True
            regKey = Registry.CurrentUser.CreateSubKey(sKey)
            If regKey Is Nothing Then
                APPLOG.WriteLine(Logger.MessageLevel.Warning, "Writing " & sValueName & " to registry failed. Registry branch " & sKey & " cannot be opened for writing")
            Else
                regKey.SetValue(sValueName, sValue)
            End If
        Catch ex As ArgumentNullException
            LogException(ex)
        Catch ex As ArgumentException
            LogException(ex)
        Catch ex As ObjectDisposedException
            LogException(ex)
        Catch ex As Security.SecurityException
            LogException(ex)
        Catch ex As UnauthorizedAccessException
            LogException(ex)
        Catch ex As IO.IOException
            LogException(ex)
        Finally
            APPMODEL.OwnExceptionHandling = False
            If regKey IsNot Nothing Then
                regKey.Close()
            End If
        End Try
        ' The result is True on every path, including after a caught exception, so a failed write
        ' shows only in the log.
        Return True
    End Function

    Public Shared Function WriteDwordValueToSettings(ByVal sValueName As String, ByVal iValue As Int32) As Boolean
        Return WriteDwordValueToSettings(BRAND.REGKEY_SETTINGS, sValueName, iValue)
    End Function

    ''' <summary>
    ''' Passing an Int32 to SetValue stores a REG_DWORD, the type ReadDwordValueFromSettings reads
    ''' back with CInt; like the string writer, this returns True even when the write failed.
    ''' </summary>
    Public Shared Function WriteDwordValueToSettings(ByVal sKey As String, ByVal sValueName As String, ByVal iValue As Int32) As Boolean
        Dim regKey As RegistryKey = Nothing
        Try
            APPMODEL.OwnExceptionHandling = True
            regKey = Registry.CurrentUser.CreateSubKey(sKey)
            If regKey Is Nothing Then
                APPLOG.WriteLine(Logger.MessageLevel.Warning, "Writing " & sValueName & " to registry failed. Registry branch " & sKey & " cannot be opened for writing")
            Else
                regKey.SetValue(sValueName, iValue)
            End If
        Catch ex As ArgumentNullException
            LogException(ex)
        Catch ex As ArgumentException
            LogException(ex)
        Catch ex As ObjectDisposedException
            LogException(ex)
        Catch ex As Security.SecurityException
            LogException(ex)
        Catch ex As UnauthorizedAccessException
            LogException(ex)
        Catch ex As IO.IOException
            LogException(ex)
        Finally
            APPMODEL.OwnExceptionHandling = False
            If regKey IsNot Nothing Then
                regKey.Close()
            End If
        End Try
        Return True
    End Function
#End Region

End Class
