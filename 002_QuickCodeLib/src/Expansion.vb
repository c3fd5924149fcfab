''' <summary>
''' Serializable pair of a language key and the expansion text QuickCode stores for it.
''' </summary>
<Serializable()> _
Public Class Expansion
    Public Key As String
    Public Text As String

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal key As String, ByVal text As String)
        Me.Key = key
        Me.Text = text
    End Sub
End Class
