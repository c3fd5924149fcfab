Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Diagnostics


''' <summary>
''' List of QuickCodes to be used by an application
''' </summary>
<Serializable()> _
Public Class QuickCodeList
    Inherits SortedList

    ''' <summary>
    ''' Write time of the file last read by LoadList(). It starts at the default DateTime value, so
    ''' the first load of an existing file runs, and later loads are skipped while the file's write
    ''' time stays the same. It is not serialized, so a list pasted as SOAP has none.
    ''' </summary>
    <NonSerialized()> _
    Private m_lastFileDateTime As DateTime
    ''' <summary>
    ''' Path used by LoadList() and SaveList(). It is not serialized, so a pasted list carries no
    ''' file name.
    ''' </summary>
    <NonSerialized()> _
    Private m_fileName As String

    Public Property Filename() As String
        Get
            Return m_fileName
        End Get
        Set(ByVal Value As String)
            m_fileName = Value
        End Set
    End Property

    ''' <summary>
    ''' If the quickcode is not in the list it adds it to the list. Otherwise it merges it
    ''' with the existing quickcode.
    ''' </summary>
    Public Function MergeItem(ByVal qc As QuickCode) As QuickCode
        ' Me(...) goes through the String Item overload, which yields Nothing when the key is
        ' absent.
        Dim current As QuickCode = Me(qc.Key)
        ' The returned object is the one held in the list afterwards, so LoadList sets expansions
        ' on the stored entry whenever the key already existed. A new key stores the very object
        ' passed in, so MergeList leaves both lists sharing those QuickCode instances.
        If IsNothing(current) Then
            MyBase.Add(qc.Key, qc)
            Return qc
        Else
            current.Merge(qc)
            Return current
        End If
    End Function

    Public Overloads Sub Remove(ByVal key As String)
        MyBase.Remove(key)
    End Sub

    ''' <summary>
    ''' Merges one XML document into the list without clearing it first and returns the number of
    ''' quickcode elements read. Elements whose key already existed still count, so the result can
    ''' exceed the growth of the list. Only top-level quickcodes elements are scanned, which skips
    ''' any XML declaration or comment.
    ''' </summary>
    Public Function LoadList(ByVal xmlReader As XmlReader) As Integer
        Dim count As Integer = 0

        Dim doc As XmlDocument = New XmlDocument()
        doc.PreserveWhitespace = False
        doc.Load(xmlReader)

        For Each node As XmlNode In doc.ChildNodes
            If node.Name = "quickcodes" Then
                For Each childnode As XmlNode In node.ChildNodes
                    If childnode.Name = "quickcode" Then
                        Dim pattern As String
                        ' A keyword attribute is accepted when pattern is missing. With neither
                        ' present, the lookup yields Nothing and reading Value throws, as it also
                        ' does for a missing description.
                        If Not IsNothing(childnode.Attributes("pattern")) Then
                            pattern = childnode.Attributes("pattern").Value
                        Else
                            pattern = childnode.Attributes("keyword").Value
                        End If
                        Dim prio As Integer
                        ' Priority defaults to 50. A non-numeric value makes Integer.Parse throw
                        ' and stops the load part way.
                        If IsNothing(childnode.Attributes("priority")) Then
                            prio = 50
                        Else
                            prio = Integer.Parse(childnode.Attributes("priority").Value)
                        End If
                        Dim qc As QuickCode = MergeItem(New QuickCode(childnode.Attributes("description").Value, _
                                                                      pattern, _
                                                                      prio))
                        count += 1

                        Dim language As String
                        Dim expansion As String

                        'expansions
                        For Each expansionnode As XmlNode In childnode.ChildNodes
                            If expansionnode.Name = "expansion" Then
                                language = expansionnode.Attributes("language").Value
                                ' This is the first child's text, normally the CDATA section
                                ' SaveList writes. An empty expansion element has no child, so
                                ' this throws.
                                expansion = expansionnode.FirstChild.Value

                                ' Strips the CRLF that SaveList puts on each side. For example,
                                ' CRLF + "abc" + CRLF has length 7, so Substring(2, 3) gives
                                ' "abc". Text without both CRLFs is kept unchanged.
                                If expansion.StartsWith(vbCrLf) AndAlso expansion.EndsWith(vbCrLf) Then
                                    expansion = expansion.Substring(2, expansion.Length - 4)
                                End If

                                qc(language) = expansion
                            End If
                        Next
                    End If
                Next
            End If
        Next

        Return count
    End Function

    Public Sub LoadList()
        ' A missing file leaves the current contents untouched rather than clearing them.
        Dim info As FileInfo = New FileInfo(Filename)
        If Not info.Exists Then
            Return
        End If

        Dim last As DateTime = info.LastWriteTime
        If DateTime.Compare(last, m_lastFileDateTime) <> 0 Then
            ' Emptying first makes this a replace, not a merge. Entries repeated inside the file
            ' still merge with each other through MergeItem.
            Me.Clear()

            Dim xmlReader As XmlReader
            xmlReader = New XmlTextReader(Filename)
            Try
                LoadList(xmlReader)
            Finally
                xmlReader.Close()
            End Try

            ' Set only after a successful read, so a load that threw is retried on the next call,
            ' even though the list may already be cleared or partly filled.
            m_lastFileDateTime = last
        End If
    End Sub

    Public Sub MergeList(ByVal filename As String)
        ' Reading into a temporary list lets the file's entries merge with the current ones
        ' instead of replacing them. A missing file merges nothing.
        Dim list As QuickCodeList = New QuickCodeList()
        list.Filename = filename
        list.LoadList()
        MergeList(list)
    End Sub

    Public Sub MergeList(ByVal list As QuickCodeList)
        For Each entry As DictionaryEntry In list
            Dim qc As QuickCode = entry.Value
            MergeItem(qc)
        Next
    End Sub

    Public Sub SaveList()
        ' Overwrites the file at Filename. Encoding.UTF8 writes a byte order mark first.
        Dim xmlWriter As XmlTextWriter = New XmlTextWriter(Filename, System.Text.Encoding.UTF8)
        xmlWriter.Formatting = Formatting.Indented
        xmlWriter.Indentation = 2

        SaveList(xmlWriter)

        xmlWriter.Close()
    End Sub

    ''' <summary>
    ''' Writes the form LoadList reads back: a quickcodes root in a default namespace, one quickcode
    ''' element per entry with pattern, description and priority attributes, and one expansion child
    ''' per non-empty language. The version attribute is the executing assembly's product
    ''' major.minor.build, and LoadList ignores it.
    ''' </summary>
    Public Sub SaveList(ByVal xmlWriter As XmlWriter)
        xmlWriter.WriteStartDocument()
        xmlWriter.WriteComment("QuickCode list")
        xmlWriter.WriteStartElement("quickcodes", "www.alrotra.com/quickcodes")
        xmlWriter.WriteAttributeString("version", FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).ProductMajorPart.ToString & "." & _
            FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).ProductMinorPart.ToString & "." & _
            FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).ProductBuildPart.ToString)

        For Each qc As QuickCode In Me.QuickCodes
            xmlWriter.WriteStartElement("quickcode")

            xmlWriter.WriteAttributeString("pattern", qc.Pattern)
            xmlWriter.WriteAttributeString("description", qc.Description)
            xmlWriter.WriteAttributeString("priority", qc.Priority.ToString())

            'write the sections out
            For index As Integer = 0 To QuickCode.LanguageCount - 1
                'write the section
                Dim lang As QuickCodeLanguage = QuickCode.Language(index)

                ' VB string comparison treats Nothing as "", so a language whose expansion is
                ' Nothing or empty writes no element.
                If qc(lang.Key) <> "" Then
                    xmlWriter.WriteStartElement("expansion")
                    xmlWriter.WriteAttributeString("language", lang.Key)
                    ' LoadList strips the surrounding CRLFs again. XmlTextWriter throws if the
                    ' text contains the CDATA end sequence.
                    xmlWriter.WriteCData(vbCrLf & qc(lang.Key) & vbCrLf)
                    xmlWriter.WriteEndElement()
                End If

            Next

            xmlWriter.WriteEndElement()
        Next

        xmlWriter.WriteEndElement()
        xmlWriter.WriteEndDocument()
    End Sub

    ''' <summary>
    ''' Getter returns Nothing for an unknown key. Setter adds or replaces the entry outright,
    ''' without merging as MergeItem does.
    ''' </summary>
    Default Overloads Public Property Item(ByVal key As String) As QuickCode
        Get
            Return MyBase.Item(key)
        End Get
        Set(ByVal Value As QuickCode)
            MyBase.Item(key) = Value
        End Set
    End Property

    ''' <summary>
    ''' The index counts entries in sorted key order. Anything outside 0 to Count - 1 throws.
    ''' </summary>
    Default Overloads Public Property Item(ByVal index As Integer) As QuickCode
        Get
            Return MyBase.GetValueList()(index)
        End Get
        Set(ByVal Value As QuickCode)
            MyBase.SetByIndex(index, Value)
        End Set
    End Property

    ''' <summary>
    ''' Puts the list on the clipboard as the same XML text SaveList writes to a file, which
    ''' PasteFromClipBoard reads back.
    ''' </summary>
    Public Sub CopyToClipBoard()
        'copy to memory stream
        Dim stream As MemoryStream = New MemoryStream()
        ' Without a byte order mark, which would stand before the XML in the clipboard text.
        Dim xmlWriter As XmlTextWriter = New XmlTextWriter(stream, New System.Text.UTF8Encoding(False))
        xmlWriter.Formatting = Formatting.Indented
        xmlWriter.Indentation = 2

        SaveList(xmlWriter)

        ' Closing flushes the writer into the stream before ToArray takes its bytes.
        xmlWriter.Close()

        'put it on the clipboard as a string
        Dim text As String = System.Text.Encoding.UTF8.GetChars(stream.ToArray())

        ' True keeps the text on the clipboard after the application exits.
        System.Windows.Forms.Clipboard.SetDataObject(text, True)
    End Sub

    ''' <summary>
    ''' For SOAP data the count is the number of entries in the pasted list. For XML it is the
    ''' number of quickcode elements read, including ones merged into existing entries.
    ''' </summary>
    Public Function PasteFromClipBoard() As Integer
        'pasting can either be from xml or soap...
        Dim data As Object = System.Windows.Forms.Clipboard.GetDataObject.GetData("System.String", True)
        Dim text As String = Nothing
        If data IsNot Nothing Then text = data.ToString.Trim()
        If text Is Nothing Then
            Throw New ApplicationException("Clipboard does not contain a text string")
        End If

        ' Text starting with a SOAP envelope is taken as a SoapFormatter-serialized QuickCodeList.
        ' Anything else is parsed as the XML form.
        If text.StartsWith("<SOAP-ENV:Envelope") Then
            Dim formatter As SoapFormatter = New SoapFormatter()
            ' Simple style ignores the assembly version recorded in the data.
            formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple
            formatter.Binder = New QuickCodeListBinder()

            Dim stream As System.IO.MemoryStream = New MemoryStream( _
                System.Text.Encoding.UTF8.GetBytes(text.Trim()))

            Dim list As QuickCodeList
            ' The handler is attached only around Deserialize and removed in Finally, so it never
            ' outlives this call, even on failure.
            AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf OnAssemblyResolve
            Try
                list = formatter.Deserialize(stream)
            Catch e As Exception
                ' Any failure, including a type refused by the binder, is rethrown with the
                ' clipboard text appended.
                Throw New ApplicationException("Invalid data on clipboard." + _
                    System.Environment.NewLine + text, e)
            Finally
                RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf OnAssemblyResolve
            End Try
            MergeList(list)
            Return list.Count
        End If

        'now must be xml...
        Dim strReader As StringReader = New StringReader(text)
        Dim xmlReader As XmlTextReader = New XmlTextReader(strReader)
        ' With no resolver, external DTDs and entities named in the pasted text are not fetched.
        xmlReader.XmlResolver = Nothing

        Dim count As Integer = LoadList(xmlReader)

        xmlReader.Close()
        Return count
    End Function

    ''' <summary>
    ''' Only a requested name ending in quickcodelib, ignoring case, is answered with this assembly.
    ''' Returning Nothing leaves other names to normal resolution.
    ''' </summary>
    Private Function OnAssemblyResolve(ByVal sender As Object, ByVal args As ResolveEventArgs) As Assembly
        If args.Name.ToLower().EndsWith("quickcodelib") Then
            Return Me.GetType().Assembly
        End If

        Return Nothing
    End Function

    Public Function QuickCodes() As IEnumerable
        Return MyBase.Values
    End Function

    ''' <summary>
    ''' Lets the SOAP form on the clipboard make only the types that a QuickCodeList is made of.
    ''' </summary>
    Private Class QuickCodeListBinder
        Inherits System.Runtime.Serialization.SerializationBinder

        ''' <summary>
        ''' Matches on the full type name only and ignores the assembly name. Any other type throws
        ''' a SerializationException, which PasteFromClipBoard wraps in an ApplicationException.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            For Each allowed As Type In New Type() {GetType(QuickCodeList), GetType(QuickCode), GetType(Expansion), _
                GetType(ArrayList), GetType(Comparer), GetType(System.Globalization.CompareInfo)}
                If allowed.FullName = typeName Then
                    Return allowed
                End If
            Next
            Throw New System.Runtime.Serialization.SerializationException("Type not allowed on the clipboard: " & typeName)
        End Function
    End Class
End Class
