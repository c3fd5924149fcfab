''' <summary>
''' Lines added to a result are written with each leading space turned into the indent string and
''' each line prefixed, and the %. marker becomes the cursor offsets.
''' </summary>
Public Class QuickCodeResultTests
    <Fact>
    Public Sub IndentsEachLeadingSpaceAndPrefixesEveryLine()
        Dim result As New QuickCodeResult()
        result.AddLine("{")
        result.AddLine("  a %.b")
        result.AddLine("}")
        Assert.Equal(">>{" & vbCrLf & ">>----a b" & vbCrLf & ">>}", result.ToString("--", ">>"))
        Assert.Equal(1, result.CursorLineOffset)
        Assert.Equal(6, result.CursorColumnOffset)
    End Sub
End Class
