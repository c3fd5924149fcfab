' Stand-in for the language configuration of Syncfusion's Essential Edit: the list of languages
' the editor knows, by index.
Namespace Syncfusion.Windows.Forms.Edit.Implementation.Config

    Public Class ConfigLanguage
        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public Property Name As String
    End Class

    Public Class Config
        Private m_knownLanguages As ConfigLanguage()

        Public Sub New(ByVal loadDefaults As Boolean)
            m_knownLanguages = New ConfigLanguage() {New ConfigLanguage("Text"), New ConfigLanguage("JScript"), _
                New ConfigLanguage("HTML"), New ConfigLanguage("VB.NET"), New ConfigLanguage("XML"), New ConfigLanguage("C#")}
        End Sub

        Public ReadOnly Property KnownLanguages(ByVal index As Integer) As ConfigLanguage
            Get
                Return m_knownLanguages(index)
            End Get
        End Property
    End Class

End Namespace
