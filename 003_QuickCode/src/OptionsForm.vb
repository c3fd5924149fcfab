' Dialog for editing the QuickCode preferences: language, date format string and whether expansion
' needs a hot key. The constructor fills the language list from the library and loads the current
' settings into the controls. Changes are only held in the controls and in currentLanguage until
' OK is pressed. OK writes them back to the shared configuration and saves them to the registry.
Imports QuickCodeLib
Imports QuickCodeLib.QuickCode
Imports QuickCodeLib.QuickCodeConfig
Imports ALROTRA.Util

Public Class OptionsForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


        For index As Integer = 0 To LanguageCount - 1
            Dim languageItem As QuickCodeLanguage = QuickCodeLib.QuickCode.Language(index)
            ComboBoxLanguage.Items.Add(languageItem)
            ' Matches by Key rather than by object, so the configured language is found even if it
            ' is a different instance.
            If languageItem.Key = currentLanguage.Key Then
                ComboBoxLanguage.SelectedIndex = index
            End If
        Next


        ' Setting Text raises TextChanged, which fills the example label and sets the OK button
        ' state at startup.
        dateFormatComboBox.Text = DateFormatString

        If IsHotKeyRequired Then
            ManualExpandRadioButton.Checked = True
        Else
            AutoExpandRadioButton.Checked = True
        End If

        UpdateUI()


    End Sub

    Friend Property ExceptionHandler() As ExceptionHandler
        Get
            Return m_exceptionHandler
        End Get
        Set(ByVal Value As ExceptionHandler)
            m_exceptionHandler = Value
        End Set
    End Property

    Private Sub dateFormatComboBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dateFormatComboBox.TextChanged
        UpdateUI()
        Try
            ' 31 December has a two-digit day and month, so the preview shows each part of the
            ' format in full.
            exampleLabel.Text = New Date(Date.Today.Year, 12, 31).ToString(dateFormatComboBox.Text)
        Catch ex As Exception
            exampleLabel.Text = ex.Message
            ' Runs after UpdateUI, so an invalid format keeps OK disabled until a valid one is
            ' typed.
            okButton.Enabled = False
        End Try
    End Sub

    Private Sub okButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles okButton.Click
        Try
            DateFormatString = dateFormatComboBox.Text
            QuickCodeConfig.Language = currentLanguage
            IsHotKeyRequired = ManualExpandRadioButton.Checked
            SaveToRegistry()
            ' Setting DialogResult closes the modal dialog; if saving fails it stays open.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            m_exceptionHandler.Handle("Could not save preferences to registry", ex)
        End Try
    End Sub

    Private Sub UpdateUI()
        okButton.Enabled = (ComboBoxLanguage.Text <> "" And dateFormatComboBox.Text <> "")
    End Sub

    Private Sub ComboBoxLanguage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxLanguage.SelectedIndexChanged
        Try
            currentLanguage = QuickCodeLib.QuickCode.Language(ComboBoxLanguage.SelectedIndex)
        Catch ex As Exception
            m_exceptionHandler.Handle("Change current language failed", ex)
        End Try
    End Sub

    Private m_exceptionHandler As ExceptionHandler
    ''' <summary>
    ''' Field initializers run before the constructor body, so the language match in the constructor
    ''' can use this value.
    ''' </summary>
    Private currentLanguage As QuickCodeLanguage = QuickCodeConfig.Language

    Private Sub OptionsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
