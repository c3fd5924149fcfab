' Keeps process-wide settings in shared fields: the default language, the date format Expand uses
' for #DATE#, a hotkey flag and a registration string. Fields start with built-in defaults.
' LoadFromRegistry overwrites them from a per-user registry key, and SaveToRegistry writes them
' back, creating the key when it is missing. Setting RegistrationInfo validates through RegInfo
' before storing, and IsRegistered checks the stored string.
Imports Microsoft.Win32

Public Class QuickCodeConfig

    Private Shared currentRegistrationInfo As String
    Private Shared _isRegistered As Boolean = False

    Shared Sub LoadFromRegistry()
        Dim cRegistry As RegistryKey = Registry.CurrentUser
        Dim cSubKey As RegistryKey = cRegistry.OpenSubKey("Software\Northwind Tools\QuickCode")

        ' When the key is absent, every setting keeps its default.
        If Not cSubKey Is Nothing Then
            Dim sDefaultLanguageKey As String = cSubKey.GetValue("DefaultLanguage")

            If Not IsNothing(sDefaultLanguageKey) Then
                Dim cDefaultLanguage As QuickCodeLanguage = QuickCode.GetLanguageByKey(sDefaultLanguageKey)

                ' A stored key that QuickCode does not know leaves the current language unchanged.
                If Not cDefaultLanguage Is Nothing Then
                    currentLanguage = cDefaultLanguage
                End If
            End If

            Dim sDateFormatString As String = cSubKey.GetValue("DateFormat")

            If Not IsNothing(sDateFormatString) Then
                currentDateFormatString = sDateFormatString
            End If

            ' A missing value reads as 1, so the hotkey stays required; any non-zero value means
            ' true, and SaveToRegistry writes back 1 or 0.
            Dim i As Integer = cSubKey.GetValue("IsHotKeyRequired", 1)

            currentIsHotKeyRequired = Not (i = 0)
            currentRegistrationInfo = cSubKey.GetValue("RegistrationInfo")
            cSubKey.Close()
        End If
    End Sub

    Shared Sub SaveToRegistry()
        Dim cRegistry As RegistryKey = Registry.CurrentUser
        Dim cSubKey As RegistryKey = cRegistry.OpenSubKey("Software\Northwind Tools\QuickCode", True)

        If cSubKey Is Nothing Then
            cSubKey = cRegistry.CreateSubKey("Software\Northwind Tools\QuickCode")
        End If

        cSubKey.SetValue("DefaultLanguage", currentLanguage.Key)
        cSubKey.SetValue("DateFormat", currentDateFormatString)
        cSubKey.SetValue("IsHotKeyRequired", IIf(currentIsHotKeyRequired, 1, 0))
        If Not currentRegistrationInfo Is Nothing Then
            cSubKey.SetValue("RegistrationInfo", currentRegistrationInfo)
        End If
        cSubKey.Close()
    End Sub

    ''' <summary>
    ''' Calling QuickCode.GetLanguageByKey here fills QuickCode's shared language list during this
    ''' class's shared initialization.
    ''' </summary>
    Private Shared currentLanguage As QuickCodeLanguage = QuickCode.GetLanguageByKey("C#")

    Shared Property Language() As QuickCodeLanguage
        Get
            Return currentLanguage
        End Get
        Set(ByVal Value As QuickCodeLanguage)
            currentLanguage = Value
        End Set
    End Property

    Private Shared currentDateFormatString As String = "dd-MM-yyyy"

    Shared Property DateFormatString() As String
        Get
            Return currentDateFormatString
        End Get
        Set(ByVal Value As String)
            currentDateFormatString = Value
        End Set
    End Property

    Private Shared currentIsHotKeyRequired As Boolean = True

    Shared Property IsHotKeyRequired() As Boolean
        Get
            Return currentIsHotKeyRequired
        End Get
        Set(ByVal Value As Boolean)
            currentIsHotKeyRequired = Value
        End Set
    End Property

    Shared Property RegistrationInfo() As String
        Get
            Return currentRegistrationInfo
        End Get
        Set(ByVal Value As String)
            ' will throw if value is invalid
            RegInfo.ValidateRegistrationInfo(Value)
            ' This line runs only when validation did not throw, so a rejected value leaves the
            ' previous one in place.
            currentRegistrationInfo = Value
        End Set
    End Property

    Shared Function IsRegistered() As Boolean
        ' Only a true result is cached. While it is false, each call checks the current string
        ' again, and a later change to RegistrationInfo cannot undo a cached true.
        If Not _isRegistered Then
            _isRegistered = RegInfo.IsRegInfoValid(currentRegistrationInfo)
        End If
        Return (_isRegistered)
    End Function

End Class
