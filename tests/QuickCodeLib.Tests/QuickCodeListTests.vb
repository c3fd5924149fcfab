Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap

Public Class QuickCodeListTests
    ''' <summary>
    ''' The sample holds two entries: "For loop" with C# and VB expansions at priority 60, and "Try"
    ''' at priority 50 with no expansions.
    ''' </summary>
    Private Shared Function Sample() As QuickCodeList
        Dim list As New QuickCodeList()
        Dim qc As New QuickCode("For loop", "for %%i%%", 60)
        qc("C#") = "for (;;)" & vbCrLf & "{" & vbCrLf & " %." & vbCrLf & "}"
        qc("VB") = "Do" & vbCrLf & "Loop"
        list.MergeItem(qc)
        list.MergeItem(New QuickCode("Try", "try", 50))
        Return list
    End Function

    <Fact>
    Public Sub SavesToAFileAndLoadsItBack()
        ' GetTempFileName creates an empty file, which SaveList then overwrites.
        Dim fileName As String = Path.GetTempFileName()
        Try
            Dim list As QuickCodeList = Sample()
            list.Filename = fileName
            list.SaveList()

            Dim loaded As New QuickCodeList()
            loaded.Filename = fileName
            loaded.LoadList()
            Assert.Equal(2, loaded.Count)
            ' Loaded entries are looked up by QCKey(description, pattern), not by position.
            Dim qc As QuickCode = loaded(QuickCode.QCKey("For loop", "for %%i%%"))
            Assert.Equal(60, qc.Priority)
            ' A fresh sample gives the expected C# text, with its line breaks and the %. marker.
            Assert.Equal(Sample()(0)("C#"), qc("C#"))
            Assert.Equal("Do" & vbCrLf & "Loop", qc("VB"))
        Finally
            File.Delete(fileName)
        End Try
    End Sub

    <Fact>
    Public Sub LoadsTheOldKeywordFormAndMergesEntriesOfTheSameKey()
        Dim list As QuickCodeList = Sample()
        ' This is the old form: a keyword attribute instead of a pattern, and expansions given per
        ' language as CDATA.
        Dim xml As String = "<quickcodes><quickcode keyword=""try"" description=""TRY"">" & _
            "<expansion language=""C#""><![CDATA[try {}]]></expansion></quickcode></quickcodes>"
        ' LoadList returns the number of entries it read, here 1.
        Assert.Equal(1, list.LoadList(New Xml.XmlTextReader(New StringReader(xml))))
        ' Keys ignore the description's case (the Merge test yields "new,y" from "New"), so the
        ' loaded entry merges into the sample's "Try" instead of being added, and the count stays
        ' 2.
        Assert.Equal(2, list.Count)
        Dim qc As QuickCode = list(QuickCode.QCKey("try", "try"))
        ' The description comes from the file, while the C# expansion is added to the entry.
        Assert.Equal("TRY", qc.Description)
        Assert.Equal(50, qc.Priority)
        Assert.Equal("try {}", qc("C#"))

        qc = New QuickCode("Try", "try", 70)
        ' Assigning at an index replaces the entry there; with the same key, the count does not
        ' grow.
        list(1) = qc
        Assert.Same(qc, list(1))
        Assert.Equal(2, list.Count)
    End Sub

    <Fact>
    Public Sub CopiesToTheClipboardAndPastesXmlOrSoap()
        Sample().CopyToClipBoard()
        Dim pasted As New QuickCodeList()
        Assert.Equal(2, pasted.PasteFromClipBoard())
        Assert.Equal("Do" & vbCrLf & "Loop", pasted(QuickCode.QCKey("For loop", "for %%i%%"))("VB"))

        ' A SoapFormatter serialization of a whole list, placed on the clipboard as text, is also
        ' accepted by PasteFromClipBoard.
        Dim stream As New MemoryStream()
        Dim formatter As New SoapFormatter()
        formatter.Serialize(stream, Sample())
        Windows.Forms.Clipboard.SetDataObject(Text.Encoding.UTF8.GetString(stream.ToArray()), True)
        pasted = New QuickCodeList()
        Assert.Equal(2, pasted.PasteFromClipBoard())
        Assert.Equal(60, pasted(QuickCode.QCKey("For loop", "for %%i%%")).Priority)

        ' A truncated SOAP envelope is reported as ApplicationException rather than a parser
        ' error.
        Windows.Forms.Clipboard.SetDataObject("<SOAP-ENV:Envelope>broken", True)
        Assert.Throws(Of ApplicationException)(Function() pasted.PasteFromClipBoard())

        stream = New MemoryStream()
        ' A SOAP payload holding another type is refused as well.
        formatter.Serialize(stream, New Marker())
        Windows.Forms.Clipboard.SetDataObject(Text.Encoding.UTF8.GetString(stream.ToArray()), True)
        Assert.Throws(Of ApplicationException)(Function() pasted.PasteFromClipBoard())
        ' Made staying False shows that the foreign object's deserialization callback never ran.
        Assert.False(Marker.Made)
    End Sub
End Class

''' <summary>
''' Another program's object on the clipboard, which records whether it was made.
''' </summary>
<Serializable()>
Public Class Marker
    Implements Runtime.Serialization.IDeserializationCallback

    ''' <summary>
    ''' The flag is shared, so it outlives the object; only OnDeserialization sets it.
    ''' </summary>
    Public Shared Made As Boolean

    Public Sub OnDeserialization(ByVal sender As Object) Implements Runtime.Serialization.IDeserializationCallback.OnDeserialization
        Made = True
    End Sub
End Class
