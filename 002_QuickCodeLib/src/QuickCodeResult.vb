Option Strict On

''' <summary>
''' Contains the result of a quick code parse.
''' </summary>
''' <remarks></remarks>
Public Class QuickCodeResult
    ''' <summary>
    ''' Raw lines in the order added. ToString rewrites them for output without changing them.
    ''' </summary>
    Private m_lines As ArrayList = New ArrayList()
    Private m_cursorColumnOffset As Integer
    Private m_cursorLineOffset As Integer
    Private m_hasCursorPosition As Boolean

    Public Sub New()

    End Sub

    Public Sub AddLine(ByVal line As String)
        m_lines.Add(line)
    End Sub

    ''' <summary>
    ''' Replaces each leading space with one copy of tab, prefixes every line, and removes the first
    ''' "%." in a line while recording where it stood. The cursor properties mean something only
    ''' after a call, and they are never reset. With tab "    ", " a%.b" becomes "    ab" with
    ''' column 5, not counting the prefix. Line offsets start at 0, and the last marked line wins.
    ''' </summary>
    Public Overloads Function ToString(ByVal tab As String, ByVal prefix As String) As String
        Dim result As String = ""
        Dim linenum As Integer
        For Each line As String In m_lines
            Dim indentation As String = ""
            Dim numtabs As Integer = 0
            For i As Integer = 0 To line.Length - 1
                If line(i) = " " Then
                    indentation &= tab
                    numtabs += 1
                Else
                    Exit For
                End If
            Next
            line = indentation + line.Substring(numtabs)

            'see if the %. insertion point is in the string
            If line.IndexOf("%.") > -1 Then
                m_cursorColumnOffset = line.IndexOf("%.")
                m_cursorLineOffset = linenum
                m_hasCursorPosition = True
                line = line.Remove(m_cursorColumnOffset, 2)
            End If

            result &= prefix & line & vbCrLf

            linenum += 1
        Next

        'remove the last cr lf
        If result.EndsWith(vbCrLf) Then
            ' Drops the final CRLF, so an empty list gives "".
            result = result.Substring(0, result.Length - 2)
        End If

        Return result
    End Function

    Public Overloads Overrides Function ToString() As String
        Return ToString(vbTab, "")
    End Function

    Public ReadOnly Property HasCursorPosition() As Boolean
        Get
            Return m_hasCursorPosition
        End Get
    End Property

    Public ReadOnly Property CursorColumnOffset() As Integer
        Get
            Return m_cursorColumnOffset
        End Get
    End Property

    Public ReadOnly Property CursorLineOffset() As Integer
        Get
            Return m_cursorLineOffset
        End Get
    End Property
End Class
