''' <summary>
''' Saves the language and date format to the registry, overwrites them in memory, and checks that
''' loading brings the saved values back. The loaded format then drives #DATE# in an expansion. The
''' settings found at the start are loaded first and saved again in Finally, so the user's stored
''' options survive a failing assertion.
''' </summary>
Public Class QuickCodeConfigTests
    <Fact>
    Public Sub SavesOptionsToTheRegistryAndLoadsThemBack()
        QuickCodeConfig.LoadFromRegistry()
        Dim oldLanguage As QuickCodeLanguage = QuickCodeConfig.Language
        Dim oldFormat As String = QuickCodeConfig.DateFormatString
        Try
            QuickCodeConfig.Language = QuickCode.GetLanguageByKey("VB")
            QuickCodeConfig.DateFormatString = "yyyy"
            QuickCodeConfig.SaveToRegistry()
            QuickCodeConfig.Language = QuickCode.GetLanguageByKey("C#")
            QuickCodeConfig.DateFormatString = "dd-MM-yyyy"
            QuickCodeConfig.LoadFromRegistry()
            Assert.Equal("VB", QuickCodeConfig.Language.Key)
            Assert.Equal("yyyy", QuickCodeConfig.DateFormatString)
            Dim qc As New QuickCode("d", "d", 50)
            qc("VB") = "#DATE#"
            Assert.Equal(Date.Now.Year.ToString(), qc.Expand("d", QuickCodeConfig.Language).ToString())
        Finally
            QuickCodeConfig.Language = oldLanguage
            QuickCodeConfig.DateFormatString = oldFormat
            QuickCodeConfig.SaveToRegistry()
        End Try
    End Sub
End Class
