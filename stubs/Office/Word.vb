' Stand-in for Microsoft Word, a host program that is not rebuilt here: a plain replacement holding
' only the members that 001 calls. Word runs when the environment variable WORD_DOCUMENT names a
' document: a UTF-8 text file, one paragraph a line, in which each change is written back at
' once. In Range text each paragraph ends with its paragraph mark (vbCr), and ranges follow the
' edits made before them.
Imports System.IO

''' <summary>
''' Visual Basic's GetObject fails on Mono, which has no running-object table; this one is found
''' first by the unchanged call GetObject(, "Word.Application") and attaches to the stand-in Word.
''' </summary>
Public Module RunningObjects

    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        If [Class] <> "Word.Application" Then Return Interaction.GetObject(PathName, [Class])
        If Not File.Exists(Environment.GetEnvironmentVariable("WORD_DOCUMENT")) Then Err.Raise(429, , "Cannot create ActiveX component.")
        Return New Word.Application
    End Function

End Module

Namespace Word

    Public Enum WdFindWrap
        wdFindContinue
    End Enum

    Public Enum WdReplace
        wdReplaceAll
    End Enum

    Public Class Application
        Public Visible As Boolean
        Public ReadOnly ActiveDocument As New Document(Environment.GetEnvironmentVariable("WORD_DOCUMENT"))
    End Class

    Public Class Document

        Private ReadOnly path As String
        Private ReadOnly ranges As New List(Of Range)
        Friend Text As String

        Public Sub New(ByVal path As String)
            Me.path = path
            Text = String.Concat(File.ReadAllLines(path).Select(Function(line) line & vbCr))
        End Sub

        Public Function Range() As Range
            Return New Range(Me, 0, Text.Length)
        End Function

        Public ReadOnly Iterator Property Paragraphs As IEnumerable(Of Paragraph)
            Get
                Dim index As Integer = 0
                Do While index < Text.Split(ControlChars.Cr).Length - 1
                    Yield New Paragraph(Me, index)
                    index += 1
                Loop
            End Get
        End Property

        Friend Sub Track(ByVal range As Range)
            ranges.Add(range)
        End Sub

        ''' <summary>
        ''' Replaces the text from start to end; each range moves with the text that follows it.
        ''' </summary>
        Friend Sub Replace(ByVal start As Integer, ByVal [end] As Integer, ByVal value As String)
            Text = Text.Substring(0, start) & value & Text.Substring([end])
            For Each range As Range In ranges
                If range.Start > start Then range.Start = Math.Max(range.Start + value.Length - [end] + start, start + value.Length)
                If range.End > start Then range.End = Math.Max(range.End + value.Length - [end] + start, start + value.Length)
            Next
        End Sub

        Friend Sub Save()
            File.WriteAllText(path, Text.Replace(vbCr, Environment.NewLine))
        End Sub

    End Class

    Public Class Paragraph

        Private ReadOnly document As Document
        Private ReadOnly index As Integer

        Public Sub New(ByVal document As Document, ByVal index As Integer)
            Me.document = document
            Me.index = index
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Dim start As Integer = 0
                For k As Integer = 1 To index
                    start = document.Text.IndexOf(ControlChars.Cr, start) + 1
                Next
                Return New Range(document, start, document.Text.IndexOf(ControlChars.Cr, start) + 1)
            End Get
        End Property

    End Class

    Public Class Range

        Friend ReadOnly document As Document
        Public Start As Integer
        Public [End] As Integer

        Public Sub New(ByVal document As Document, ByVal start As Integer, ByVal [end] As Integer)
            Me.document = document
            SetRange(start, [end])
            document.Track(Me)
        End Sub

        Public Sub SetRange(ByVal Start As Integer, ByVal [End] As Integer)
            Me.Start = Start
            Me.End = [End]
        End Sub

        Public Property Text As String
            Get
                Return document.Text.Substring(Start, [End] - Start)
            End Get
            Set(ByVal value As String)
                document.Replace(Start, [End], value)
                document.Save()
            End Set
        End Property

        Public ReadOnly Property Words As Words
            Get
                Return New Words(Me)
            End Get
        End Property

        Public ReadOnly Property Find As Find
            Get
                Return New Find(Me)
            End Get
        End Property

        ''' <summary>The stand-in has no window in which to show a selection.</summary>
        Public Sub [Select]()
        End Sub

    End Class

    ''' <summary>
    ''' The words of a range as it stands now, counted from 1: a word is a run of non-space
    ''' characters with the spaces after it, and a paragraph mark is a word by itself.
    ''' </summary>
    Public Class Words

        Private ReadOnly range As Range

        Public Sub New(ByVal range As Range)
            Me.range = range
        End Sub

        Private Function Starts() As List(Of Integer)
            Dim t As String = range.Text
            Starts = New List(Of Integer)
            For k As Integer = 0 To t.Length - 1
                If k = 0 OrElse t(k - 1) = ControlChars.Cr OrElse t(k) = ControlChars.Cr OrElse (t(k - 1) = " "c AndAlso t(k) <> " "c) Then Starts.Add(range.Start + k)
            Next
            Starts.Add(range.End)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Starts().Count - 1
            End Get
        End Property

        Public Function Item(ByVal index As Integer) As Range
            Dim all As List(Of Integer) = Starts()
            Return New Range(range.document, all(index - 1), all(index))
        End Function

    End Class

    Public Class Replacement
        Public Text As String
    End Class

    ''' <summary>Finds Text in the range and replaces every occurrence with Replacement.Text.</summary>
    Public Class Find

        Private ReadOnly range As Range
        Public Text As String
        Public ReadOnly Replacement As New Replacement
        Public Forward As Boolean
        Public Wrap As WdFindWrap
        Public Format As Boolean
        Public MatchCase As Boolean
        Public MatchWholeWord As Boolean
        Public MatchWildcards As Boolean
        Public MatchSoundsLike As Boolean
        Public MatchAllWordForms As Boolean

        Public Sub New(ByVal range As Range)
            Me.range = range
        End Sub

        ''' <summary>The stand-in's text has no formatting to clear.</summary>
        Public Sub ClearFormatting()
        End Sub

        Public Function Execute(Optional ByVal Replace As WdReplace = WdReplace.wdReplaceAll) As Boolean
            Dim comparison As StringComparison = If(MatchCase, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            Dim at As Integer = range.Text.IndexOf(Text, comparison)
            Execute = at >= 0
            Do While at >= 0
                range.document.Replace(range.Start + at, range.Start + at + Text.Length, Replacement.Text)
                at = range.Text.IndexOf(Text, at + Replacement.Text.Length, comparison)
            Loop
            range.document.Save()
        End Function

    End Class

End Namespace
