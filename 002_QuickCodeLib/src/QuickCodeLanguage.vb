' Describes one language that QuickCode can expand for: a key used in lookups and expansion
' entries, a display name, a semicolon-separated extension list, an optional Syncfusion editor
' ConfigLanguage and a VSIDEName string. It is serializable and has a parameterless constructor
' with read/write properties. MatchesExtension is what QuickCode.GetLanguageByExtension uses to
' choose a language for a file.
Imports Syncfusion.Windows.Forms

<Serializable()> _
Public Class QuickCodeLanguage

    Private m_name As String
    Private m_key As String
    Private m_extensions As String
    Private m_config As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLanguage
    Private m_VSIDEName As String

    Public Property Name() As String
        Get
            Return Me.m_name
        End Get
        Set(ByVal Value As String)
            Me.m_name = Value
        End Set
    End Property

    Public Property Key() As String
        Get
            Return Me.m_key
        End Get
        Set(ByVal Value As String)
            Me.m_key = Value
        End Set
    End Property

    Public Property Extensions() As String
        Get
            Return Me.m_extensions
        End Get
        Set(ByVal Value As String)
            Me.m_extensions = Value
        End Set
    End Property

    Public Property Config() As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLanguage
        Get
            Return Me.m_config
        End Get
        Set(ByVal Value As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLanguage)
            Me.m_config = Value
        End Set
    End Property

    Public Property VSIDEName() As String
        Get
            Return Me.m_VSIDEName
        End Get
        Set(ByVal Value As String)
            Me.m_VSIDEName = Value
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ByVal sKey As String, ByVal sName As String, ByVal sExtensions As String, ByVal cConfig As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLanguage, ByVal sVSIDEName As String)
        Key = sKey
        Name = sName
        Extensions = sExtensions
        Config = cConfig
        VSIDEName = sVSIDEName
    End Sub

    Public Function MatchesExtension(ByVal extension As String) As Boolean
        ' The check is case-insensitive, and a ";" is appended so the last entry also ends in one;
        ' the argument must match the end of an entry. For example, ".HTM" matches
        ' ".aspx;.asp;.htm;.html;.xml" through ".htm;".
        Return (m_extensions & ";").ToLower().IndexOf(extension.ToLower() & ";") > -1
    End Function

    Public Overrides Function ToString() As String
        ' Returns Name, so the object shows as its name wherever it is turned into text.
        Return Me.m_name
    End Function
End Class
