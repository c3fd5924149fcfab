' Defines QuickCode templates: a pattern line with %%variable%% placeholders and optional trailing
' %{variable}% sections, plus one expansion text per language, and a shared list of
' QuickCodeLanguage entries that is filled on first use and searched by key, extension or
' VSIDEName. Matching turns the pattern into an anchored, case-insensitive regex with one named
' group per variable, and drops optional sections from the end until the line matches. Expand then
' maps each %%marker%% in the chosen language's expansion to a pattern variable and substitutes
' the captured text, applying any case suffix. It fills #DATE#, #USER# and #LINE# and splits the
' result into lines of a QuickCodeResult. UnsupportedLanguageException pairs a fixed message with
' a settable language string.
Imports Syncfusion.Windows.Forms.Edit.Implementation.Config
Imports System.Text.RegularExpressions
Imports System

Public Class UnsupportedLanguageException
    Inherits ApplicationException
    Private m_language As String = ""

    Public Sub New()
        MyBase.New("Unsupported language")
    End Sub

    Public Sub New(ByVal sLanguage As String)
        ' Chains to the parameterless constructor so the fixed message is kept, then records the
        ' language.
        MyClass.New()
        m_language = sLanguage
    End Sub

    Public Property Language() As String
        Get
            Return m_language
        End Get
        Set(ByVal Value As String)
            m_language = Value
        End Set
    End Property
End Class

<Serializable()> _
Public Class QuickCode
    ''' <summary>
    ''' Builds the identity string behind Key: the lowercased description, a comma, then the pattern
    ''' unchanged, e.g. ("Property", "prop %%x%%") gives "property,prop %%x%%", so descriptions that
    ''' differ only in case share a key while patterns that differ in case do not.
    ''' </summary>
    Public Shared Function QCKey(ByVal description As String, ByVal pattern As String) As String
        Return description.ToLower & "," & pattern
    End Function

    Shared ReadOnly Property LanguageCount() As Integer
        Get
            ' Every shared accessor calls FillLanguages first, so the list is built on first use
            ' whichever accessor runs first.
            FillLanguages()
            Return m_Languages.Count
        End Get
    End Property

    Shared ReadOnly Property Language(ByVal index As Integer) As QuickCodeLanguage
        Get
            FillLanguages()
            ' The index follows the insertion order in FillLanguages, and an index out of range
            ' throws from the ArrayList.
            Return m_Languages(index)
        End Get
    End Property

    ''' <summary>
    ''' Returns the first language in list order whose extension list contains the extension, or
    ''' else the "*" entry; because HTML comes before XML, ".xml" resolves to HTML.
    ''' </summary>
    Shared Function GetLanguageByExtension(ByVal extension As String) As QuickCodeLanguage
        FillLanguages()

        Dim cLanguage As QuickCodeLanguage
        Dim cDefaultLanguage As QuickCodeLanguage = Nothing

        For Each cLanguage In m_Languages
            ' The "*" entry is kept as the fallback during the scan; since it is added last, it is
            ' reached only when no earlier entry matched.
            If cLanguage.Key = "*" Then
                cDefaultLanguage = cLanguage
            End If

            If cLanguage.MatchesExtension(extension) Then
                Return cLanguage
            End If
        Next

        Return cDefaultLanguage
    End Function

    ''' <summary>
    ''' Compares exactly and case-sensitively; when nothing matches, the function ends without
    ''' Return and so yields Nothing, while an empty name finds the "*" entry.
    ''' </summary>
    Shared Function GetLanguageByVSIDEName(ByVal VSIDEName As String) As QuickCodeLanguage
        FillLanguages()

        Dim cLanguage As QuickCodeLanguage

        For Each cLanguage In m_Languages
            If cLanguage.VSIDEName = VSIDEName Then
                Return cLanguage
            End If
        Next
    End Function

    ''' <summary>
    ''' Compares keys exactly and case-sensitively, and an unknown key yields Nothing; the Expansion
    ''' setter relies on this to refuse texts for unknown languages.
    ''' </summary>
    Shared Function GetLanguageByKey(ByVal key As String) As QuickCodeLanguage
        FillLanguages()

        Dim cLanguage As QuickCodeLanguage

        For Each cLanguage In m_Languages
            If cLanguage.Key = key Then
                Return cLanguage
            End If
        Next
    End Function

    ''' <summary>
    ''' Builds the table only while it is empty, so later calls do nothing; the entry order decides
    ''' GetLanguageByExtension, the "*" catch-all stays last and J# gets no editor config.
    ''' </summary>
    Private Shared Sub FillLanguages()
        If m_Languages.Count = 0 Then
            Dim languageConfig As New Config(False)

            ' note that we are using merely a SAFE version of Config here (to learn the filname extensions and comment delimiters
            m_Languages.Add(New QuickCodeLanguage("C#", "C#", ".cs", languageConfig.KnownLanguages(5), "CSharp"))
            m_Languages.Add(New QuickCodeLanguage("VB", "VB.NET", ".vb", languageConfig.KnownLanguages(3), "Basic"))
            m_Languages.Add(New QuickCodeLanguage("J#", "J#", ".jsl", Nothing, "Visual JSharp"))
            m_Languages.Add(New QuickCodeLanguage("HTML", "HTML", ".aspx;.asp;.htm;.html;.xml", languageConfig.KnownLanguages(2), "HTML/XML"))
            m_Languages.Add(New QuickCodeLanguage("XML", "XML", ".xml;.config", languageConfig.KnownLanguages(4), "XML"))
            m_Languages.Add(New QuickCodeLanguage("*", "Other", "", languageConfig.KnownLanguages(0), "")) ' Actually this is just a (safe?) guess
        End If
    End Sub

    <System.Xml.Serialization.XmlArrayItem(GetType(QuickCodeLanguage))> _
    Private Shared m_Languages As New ArrayList
    Private m_description As String
    Private m_pattern As String
    ''' <summary>
    ''' The Expansions property returns this same list, so changes made through either one are seen
    ''' by both.
    ''' </summary>
    Public m_expansionList As New ArrayList
    Private m_priority As Integer

    Public Property Pattern() As String
        Get
            Return m_pattern
        End Get
        Set(ByVal Value As String)
            m_pattern = Value
        End Set
    End Property

    Public ReadOnly Property Expansions() As ArrayList
        Get
            Return m_expansionList
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the text of the first entry whose key matches, or "" when there is none.
    ''' </summary>
    Default Public Property Expansion(ByVal languageKey As String) As String
        Get
            Dim cExpansion As Expansion

            For Each cExpansion In m_expansionList
                If cExpansion.Key = languageKey Then
                    Return cExpansion.Text
                End If
            Next

            Return ""
        End Get
        Set(ByVal Value As String)
            Dim cExpansion As Expansion

            For Each cExpansion In m_expansionList
                If Not IsNothing(cExpansion) AndAlso cExpansion.Key = languageKey Then
                    ' The list is changed only right before Exit For, so the enumerator is never
                    ' advanced after the removal, which an ArrayList enumerator would reject.
                    m_expansionList.Remove(cExpansion)
                    Exit For
                End If
            Next

            ' Assigning "" only deletes. A non-empty text is stored only when GetLanguageByKey
            ' knows the key, so with an unknown key the old entry is removed and nothing replaces
            ' it.
            If Value <> "" Then
                Dim cExpansionLanguage As QuickCodeLanguage = GetLanguageByKey(languageKey)

                If cExpansionLanguage Is Nothing Then
                    Exit Property
                End If

                m_expansionList.Add(New Expansion(languageKey, Value))
            End If
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_description
        End Get
        Set(ByVal Value As String)
            m_description = Value
        End Set
    End Property

    Public ReadOnly Property Key() As String
        Get
            Return QuickCode.QCKey(m_description, m_pattern)
        End Get
    End Property

    Public Property Priority() As Integer
        Get
            Return m_priority
        End Get
        Set(ByVal Value As Integer)
            m_priority = Value
        End Set
    End Property

    Public Sub New(ByVal description As String, ByVal pattern As String, ByVal priority As Integer)
        MyBase.New()
        Me.Description = description
        Me.Pattern = pattern
        Me.Priority = priority
    End Sub

    Public Sub New()
        ' New templates start with an empty description and pattern and a priority of 50.
        MyClass.New("", "", 50)
    End Sub

    'returns true if QuickCode matches line
    Public Function Matches(ByVal line As String) As Boolean
        Dim argList As Hashtable = Nothing
        ' Counts as a match when the full pattern or any shortened form of it matches; the
        ' argument table is not used.
        Return (Not (CreateMatchingPattern(line, argList) Is Nothing))
    End Function

    ''' <summary>
    ''' Returns the first regex built from the pattern that matches the line, shortening the pattern
    ''' between tries. Example: "prop %%name%% %{type}%" fails on "prop x", so the text from "%{"
    ''' onward is cut to "prop %%name%% ", then cut back to the closing "%%" to give "prop
    ''' %%name%%", which matches.
    ''' </summary>
    Private Function CreateMatchingPattern(ByVal line As String, ByRef argList As Hashtable) As String
        Dim sPattern As String = m_pattern

        Do
            ' CreatePattern rebuilds argList on every try, so the caller ends up with the
            ' variables of the last pattern tried.
            Dim cPattern As String = CreatePattern(argList, sPattern)
            Dim cRegEx As New Regex( _
                cPattern, RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Singleline)
            Dim cMatch As Match = cRegEx.Match(line)

            If cMatch.Success Then
                Return cPattern
            End If

            ' With no match, the last optional section is removed from the raw pattern.
            Dim iExpansionStart As Integer = sPattern.LastIndexOf("%{")

            If iExpansionStart < 0 Then
                Exit Do
            End If

            sPattern = sPattern.Substring(0, iExpansionStart)

            Dim iExpansionEnd As Integer = sPattern.LastIndexOf("}%")
            Dim iVariableEnd As Integer = sPattern.LastIndexOf("%%")

            If iExpansionEnd > iVariableEnd Then
                iVariableEnd = iExpansionEnd
            End If

            ' Cuts back to just after the last closing "%%" or "}%", so literal text between that
            ' variable and the removed section goes as well; with no variable left, only trailing
            ' spaces are trimmed.
            If iVariableEnd >= 0 Then
                sPattern = sPattern.Substring(0, iVariableEnd + 2)
            Else
                sPattern = sPattern.TrimEnd()
            End If
        Loop

        ' Reached once no "%{" is left to remove.
        Return Nothing
    End Function

    ''' <summary>
    ''' Escapes regex characters, turns each %%name%% and %{name}% into a lazy named group, and
    ''' records argList as lowercased name to original name. Example: "prop %%type%% %%name%%"
    ''' becomes ^prop(\s)(?&lt;type&gt;.+?)(\s)(?&lt;name&gt;.+?)$, and on "prop a b c" type gets
    ''' "a" and name gets "b c".
    ''' </summary>
    Private Function CreatePattern(ByRef argList As Hashtable, ByVal patternIn As String) As String
        Dim cSpecialChar As Char
        Dim iResultStartIndex As Integer = 0
        Dim sResult As String = ""
        Dim sEscapedPattern As String = patternIn
        Dim sSpecialChars As String = "\.$^{}[](|)*+?" ' note backslash must appear first

        argList = New Hashtable

        For Each cSpecialChar In sSpecialChars
            ' Backslash is replaced first so that the backslashes added in front of the later
            ' characters are not escaped a second time.
            sEscapedPattern = sEscapedPattern.Replace(cSpecialChar.ToString, "\" & cSpecialChar)
        Next

        ' replace variables with match groups
        Dim iVariableStartIndex As Integer = -1
        Dim iVariableEndIndex As Integer
        Dim sVariable As String
        Do
            ' The search starts one past the previous closing "%%", so a closing marker is never
            ' reused as an opening one; an unpaired "%%" is copied into the regex as literal text.
            iVariableStartIndex = sEscapedPattern.IndexOf("%%", iVariableStartIndex + 1)
            If iVariableStartIndex > -1 Then
                iVariableEndIndex = sEscapedPattern.IndexOf("%%", iVariableStartIndex + 1)
                If iVariableEndIndex > -1 Then
                    sVariable = sEscapedPattern.Substring(iVariableStartIndex + 2, iVariableEndIndex - iVariableStartIndex - 2)
                    ' The key is lowercased and the value keeps the spelling used as the group
                    ' name; a repeated name is recorded once but still becomes a second group with
                    ' the same name.
                    If Not (argList.ContainsKey(sVariable.ToLower)) Then
                        argList.Add(sVariable.ToLower, sVariable)
                    End If
                    ' Each group needs at least one character. Because ".+?" is lazy and the regex
                    ' is anchored, earlier variables take the shortest text that still lets the
                    ' rest match.
                    sResult &= sEscapedPattern.Substring(iResultStartIndex, iVariableStartIndex - iResultStartIndex) & "(?<" & sVariable & ">.+?)"
                    iResultStartIndex = iVariableEndIndex + 2
                    iVariableStartIndex = iVariableEndIndex
                Else
                    ' string has no variables
                End If
            Else
                ' all variables have been replaced
                sResult &= sEscapedPattern.Substring(iResultStartIndex)
                Exit Do
            End If
        Loop

        sEscapedPattern = sResult
        sResult = ""
        iVariableStartIndex = -1
        iResultStartIndex = 0

        ' handle variables of the form %\{variable\}%
        Do
            ' Escaping has already turned %{name}% into %\{name\}%, so the escaped forms are
            ' searched for, and the offsets of 3 skip those three-character markers.
            iVariableStartIndex = sEscapedPattern.IndexOf("%\{", iVariableStartIndex + 1)
            If iVariableStartIndex > -1 Then
                iVariableEndIndex = sEscapedPattern.IndexOf("\}%", iVariableStartIndex + 1)
                If iVariableEndIndex > -1 Then
                    sVariable = sEscapedPattern.Substring(iVariableStartIndex + 3, iVariableEndIndex - iVariableStartIndex - 3)
                    If Not (argList.ContainsKey(sVariable.ToLower)) Then
                        argList.Add(sVariable.ToLower, sVariable)
                    End If
                    sResult &= sEscapedPattern.Substring(iResultStartIndex, iVariableStartIndex - iResultStartIndex) & "(?<" & sVariable & ">.+?)"
                    iResultStartIndex = iVariableEndIndex + 3
                    iVariableStartIndex = iVariableEndIndex
                Else
                    ' string has no variables
                End If
            Else
                ' all variables have been replaced
                sResult &= sEscapedPattern.Substring(iResultStartIndex)
                Exit Do
            End If
        Loop

        ' replace double spaces
        Do While sResult.IndexOf("  ") > -1
            sResult = sResult.Replace("  ", " ")
        Loop

        sResult = sResult.Replace(" ", "(\s)")

        ' The ^ and $ anchors require the whole line to match.
        Return "^" & sResult & "$"
    End Function

    Private Function CreatePattern(ByRef argList As Hashtable) As String
        Return CreatePattern(argList, m_pattern)
    End Function

    ''' <summary>
    ''' Turns each %%marker%% into ${marker} and fills argList with the marker mapped to its
    ''' lowercased variable name, which is the text before the first ':'. For example, "int
    ''' %%Name:u%%" gives "int ${Name:u}" and Name:u maps to name. Marker keys keep their case, so
    ''' %%Name%% and %%name%% are separate entries for one variable, and an unpaired "%%" and the
    ''' text after it are copied unchanged.
    ''' </summary>
    Public Function CreateExpansion(ByVal expansion As String, ByRef argList As Hashtable) As String
        Dim sResult As String = ""
        Dim iExpansionStartIndex As Integer = 0
        Dim iExpansionEndIndex As Integer
        Dim iResultStartIndex As Integer = 0

        argList = New Hashtable

        Do
            iExpansionStartIndex = expansion.IndexOf("%%", iExpansionStartIndex)
            If iExpansionStartIndex > -1 Then
                iExpansionEndIndex = expansion.IndexOf("%%", iExpansionStartIndex + 2)
                If iExpansionEndIndex = -1 Then
                    sResult &= expansion.Substring(iResultStartIndex)
                    Exit Do
                End If
                Dim sExpansion As String = expansion.Substring(iExpansionStartIndex + 2, iExpansionEndIndex - iExpansionStartIndex - 2)
                If Not (argList.ContainsKey(sExpansion)) Then
                    Dim iFunctionIndex As Integer = sExpansion.IndexOf(":"c)
                    Dim sVariable As String

                    If iFunctionIndex > -1 Then
                        sVariable = sExpansion.Substring(0, iFunctionIndex)
                    Else
                        sVariable = sExpansion
                    End If
                    argList.Add(sExpansion, sVariable.ToLower())
                End If
                sResult &= expansion.Substring(iResultStartIndex, iExpansionStartIndex - iResultStartIndex) & "${" & sExpansion & "}"
                iResultStartIndex = iExpansionEndIndex + 2
                iExpansionStartIndex = iResultStartIndex
            Else
                sResult &= expansion.Substring(iResultStartIndex)
                Exit Do
            End If
        Loop

        Return sResult
    End Function

    Public Function Expand(ByVal source As String, ByVal language As QuickCodeLanguage) As QuickCodeResult
        Dim newCode As New QuickCodeResult
        Dim argList As Hashtable = Nothing
        ' argList maps lowercased pattern variables to group names for the pattern form that
        ' matched.
        Dim sPattern As String = CreateMatchingPattern(source, argList)

        ' hash names in expansion to the names in the pattern
        Dim expansionArgList As Hashtable = Nothing
        ' Fills expansionArgList with the markers of this language's expansion text, each mapped
        ' to the variable it names.
        CreateExpansion(Expansion(language.Key), expansionArgList)

        Dim cRegEx As New Regex(sPattern, RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Singleline)
        Dim cRegExResults As Match = cRegEx.Match(source)

        ' Example: pattern "prop %%name%%", line "prop count" and expansion "int %%name:u%%;"
        ' capture "count", the :u suffix makes it "Count", and the body becomes "int Count;%.".
        If cRegExResults.Success Then

            Dim arglistRemoveKeys As New ArrayList
            Dim sExpansionBody As String = Expansion(language.Key)

            ' Every marker whose variable equals this pattern variable, in any case and with any
            ' suffix, receives the captured text.
            For Each sPatternVariable As String In argList.Keys
                Dim sGroupName As String = CStr(argList(sPatternVariable))

                For Each sMarker As String In expansionArgList.Keys
                    If Not IsNothing(expansionArgList(sMarker)) Then
                        Dim sMarkerVariable As String = CStr(expansionArgList(sMarker))

                        If sMarkerVariable = sPatternVariable Then

                            Dim sText As String = cRegExResults.Groups(sGroupName).Value

                            ' Suffix checks are case-sensitive: ":U" upper-cases everything, ":u"
                            ' only the first character, ":L" lower-cases everything and ":l" only
                            ' the first character; any other suffix leaves the capture unchanged.
                            If sMarker.EndsWith(":U") Then
                                sText = sText.ToUpper()
                            ElseIf sMarker.EndsWith(":u") Then
                                sText = MakeU(sText)
                            ElseIf sMarker.EndsWith(":L") Then
                                sText = sText.ToLower()
                            ElseIf sMarker.EndsWith(":l") Then
                                sText = MakeL(sText)
                            End If

                            sExpansionBody = sExpansionBody.Replace("%%" & sMarker & "%%", sText)
                            ' Handled markers are collected here and removed after the loops,
                            ' because a Hashtable cannot be changed while it is being enumerated.
                            arglistRemoveKeys.Add(sMarker)
                        End If
                    End If
                Next
            Next

            For Each sKey As String In arglistRemoveKeys
                expansionArgList.Remove(sKey)
            Next

            ' Markers left without a pattern variable, including those from optional sections
            ' dropped during matching, are replaced with nothing.
            For Each sKey As String In expansionArgList.Keys
                If Not IsNothing(expansionArgList(sKey)) Then
                    sExpansionBody = sExpansionBody.Replace("%%" & sKey & "%%", "")
                End If
            Next

            ' The date format comes from QuickCodeConfig's shared settings, and #LINE# receives
            ' the whole source line.
            sExpansionBody = sExpansionBody.Replace("#DATE#", Date.Now.ToString(QuickCodeConfig.DateFormatString))
            sExpansionBody = sExpansionBody.Replace("#USER#", Environment.UserName)
            sExpansionBody = sExpansionBody.Replace("#LINE#", source)

            ' Guarantees that "%." appears at least once, adding it at the very end when the body
            ' has none.
            If sExpansionBody.IndexOf("%.") < 0 Then
                sExpansionBody &= "%."
            End If

            ' Each CRLF becomes Chr(0) so that Split on that one character separates lines; a lone
            ' CR or LF stays inside a line.
            sExpansionBody = sExpansionBody.Replace(vbCrLf, Chr(0))

            Dim aLines() As String = sExpansionBody.Split(Chr(0))

            For Each sLine As String In aLines
                newCode.AddLine(sLine)
            Next
        Else
            ' When the line does not match, the caller gets Nothing instead of a result.
            newCode = Nothing
        End If

        Return newCode
    End Function

    ''' <summary>
    ''' Finds the separator in a lowercased copy of line, so letters in the separator match only
    ''' when given in lower case. It returns the text before the separator and leaves the rest in
    ''' line, e.g. "Foo,Bar" with "," returns "Foo" and leaves "Bar"; with no separator it returns
    ''' the whole line and empties it.
    ''' </summary>
    Public Shared Function GetWord(ByRef line As String, ByRef separator As String) As String
        Dim iIndex As Integer = line.ToLower.IndexOf(separator)
        Dim sResult As String

        If iIndex > -1 Then
            sResult = line.Substring(0, iIndex)
            line = line.Substring(iIndex + separator.Length)
        Else
            sResult = line
            line = ""
        End If

        Return sResult
    End Function

    ''' <summary>
    ''' Upper-cases only the first character, and an empty string gives "".
    ''' </summary>
    Private Function MakeU(ByVal s As String) As String
        If s.Length > 0 Then
            Return s.Substring(0, 1).ToUpper & s.Substring(1)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Lower-cases only the first character, and an empty string gives "".
    ''' </summary>
    Private Function MakeL(ByVal s As String) As String
        If s.Length > 0 Then
            Return s.Substring(0, 1).ToLower & s.Substring(1)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Copies the description, pattern and priority, and copies only non-empty expansions through
    ''' the default property. Expansions for languages the source lacks stay, matching keys are
    ''' replaced and unknown language keys are dropped.
    ''' </summary>
    Public Sub Merge(ByVal source As QuickCode)
        m_description = source.Description
        m_pattern = source.Pattern
        m_priority = source.Priority

        Dim cExpansion As Expansion

        For Each cExpansion In source.Expansions
            If cExpansion.Text <> "" Then
                Me.Expansion(cExpansion.Key) = cExpansion.Text
            End If
        Next
    End Sub

    Public ReadOnly Property ListCaption() As String
        Get
            ' For example, "Property (prop %%x%%)".
            Return m_description & " (" & m_pattern & ")"
        End Get
    End Property
End Class
