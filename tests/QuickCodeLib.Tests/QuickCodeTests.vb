''' <summary>
''' Checks single entries: whole-line pattern matching, expansion of %%variables%% with case
''' modifiers, #LINE#, optional tails and the %. caret, plus expansion storage per language, merging
''' and language lookup. Make builds each entry with only a C# expansion, and expansions use the C#
''' language fetched once.
''' </summary>
Public Class QuickCodeTests
    Private Shared ReadOnly CSharp As QuickCodeLanguage = QuickCode.GetLanguageByKey("C#")

    Private Shared Function Make(ByVal pattern As String, ByVal expansion As String) As QuickCode
        Dim qc As New QuickCode("Test", pattern, 50)
        qc("C#") = expansion
        Return qc
    End Function

    <Fact>
    Public Sub ExpandsVariablesModifiersLineAndCaret()
        ' Variable names match without case, so %%NAME:l%% reads name; :u raises the first letter,
        ' :U the whole value, and the leading space becomes a tab in the default output.
        Dim qc As QuickCode = Make("prop %%type%% %%name%%", "%%type%% %%name:u%% %%name:U%% %%NAME:l%%" & vbCrLf & " //#LINE#%.")
        Assert.True(qc.Matches("prop int count"))
        Dim result As QuickCodeResult = qc.Expand("prop int count", CSharp)
        Assert.Equal("int Count COUNT count" & vbCrLf & vbTab & "//prop int count", result.ToString())
        Assert.True(result.HasCursorPosition)
        Assert.Equal(1, result.CursorLineOffset)
        ' The column is the tab (1) plus "//prop int count" (16), which gives 17, where %. stood.
        Assert.Equal(17, result.CursorColumnOffset)
    End Sub

    <Fact>
    Public Sub DropsTheOptionalTailThatIsNotTyped()
        Dim qc As QuickCode = Make("for %%i%% %{count}%", "for %%i%% < %%count%%;")
        ' The %{count}% tail is optional; when it is not typed, %%count%% expands to an empty
        ' string.
        Assert.Equal("for i < n;", qc.Expand("for i n", CSharp).ToString())
        Assert.Equal("for i < ;", qc.Expand("for i", CSharp).ToString())
        ' A space is required between the literal and the variable.
        Assert.False(qc.Matches("fori"))
    End Sub

    <Fact>
    Public Sub MatchesWholeLinesIgnoringCaseWithSpecialCharactersLiteral()
        ' The parentheses and the dot are matched literally, and the whole line must match.
        Dim qc As QuickCode = Make("(x) %%a%%.", "%%a%%")
        Assert.True(qc.Matches("(X) 1."))
        Assert.False(qc.Matches("(x) 1"))
        Assert.False(qc.Matches("y (x) 1."))
        ' A run of spaces in the pattern also matches a tab.
        Assert.True(Make("a  b", "x").Matches("a" & vbTab & "b"))
    End Sub

    <Fact>
    Public Sub AppendsTheCaretWhenTheExpansionHasNone()
        Dim result As QuickCodeResult = Make("cw", "Console.WriteLine();").Expand("cw", CSharp)
        Assert.Equal("Console.WriteLine();", result.ToString())
        ' With no %. in the expansion, the caret goes to the end: "Console.WriteLine();" is 20
        ' characters.
        Assert.Equal(20, result.CursorColumnOffset)
    End Sub

    <Fact>
    Public Sub ExpansionsForUnknownLanguagesAreRefusedAndEmptyOnesDeleted()
        Dim qc As QuickCode = Make("x", "y")
        ' Setting an unknown language is ignored, and reading it gives "".
        qc("Cobol") = "z"
        Assert.Equal("", qc("Cobol"))
        ' Assigning "" removes the expansion instead of storing it.
        qc("C#") = ""
        Assert.Equal(0, qc.Expansions.Count)
    End Sub

    <Fact>
    Public Sub MergeKeepsExpansionsTheSourceLacks()
        Dim target As QuickCode = Make("x", "cs")
        target("VB") = "vb"
        Dim source As New QuickCode("New", "y", 70)
        source("VB") = "vb2"
        ' Merge takes the source's description, pattern and priority, and keeps the target's C#
        ' expansion, which the source lacks.
        target.Merge(source)
        Assert.Equal("cs", target("C#"))
        Assert.Equal("vb2", target("VB"))
        Assert.Equal(70, target.Priority)
        Assert.Equal("new,y", target.Key)
    End Sub

    <Fact>
    Public Sub FindsLanguagesByExtensionAndIdeName()
        ' Extensions are matched without case, ".xml" maps to HTML, and an unknown extension falls
        ' back to "*"; an unknown IDE name gives Nothing.
        Assert.Equal("HTML", QuickCode.GetLanguageByExtension(".xml").Key)
        Assert.Equal("VB", QuickCode.GetLanguageByExtension(".VB").Key)
        Assert.Equal("*", QuickCode.GetLanguageByExtension(".txt").Key)
        Assert.Equal("C#", QuickCode.GetLanguageByVSIDEName("CSharp").Key)
        Assert.Null(QuickCode.GetLanguageByVSIDEName("Fortran"))
        Assert.Null(QuickCode.Language(2).Config)
    End Sub

    <Fact>
    Public Sub UnsupportedLanguageKeepsTheFixedMessage()
        ' The message stays fixed, and the language is kept only in its own property.
        Dim ex As New UnsupportedLanguageException("Cobol")
        Assert.Equal("Unsupported language", ex.Message)
        Assert.Equal("Cobol", ex.Language)
    End Sub
End Class
