' Stand-in for the Khmer word-segmentation engine that 001, 003 and 004 call, which can't be had:
' a small working replacement holding only what they call. Each dictionary is a plain word list,
' one word a line, in a file named after it (KhmerCorrector.txt, corporafix.txt) beside this
' assembly.
Imports System.Globalization
Imports System.IO

Namespace PLCSearchEngine

    Public Enum SegmentationAlgorithm
        LongestSegmentation = 0
        MaximalMatching = 1
    End Enum

End Namespace

Namespace PLCErrorWordDetector

    Public Enum KhDictionary
        KhmerCorrector = 0
        corporafix = 1
    End Enum

    Public Class SegWord
        Public Word As String
    End Class

    Public Class ErrorWordDetector

        Private ReadOnly words As New Dictionary(Of KhDictionary, HashSet(Of String))
        Private longestWord As Integer

        ''' <summary>
        ''' Reads every dictionary's word list; the algorithm is chosen again for each call.
        ''' </summary>
        Public Sub New(ByVal algorithm As PLCSearchEngine.SegmentationAlgorithm)
            Dim folder As String = Path.GetDirectoryName(GetType(ErrorWordDetector).Assembly.Location)
            For Each dictionary As KhDictionary In [Enum].GetValues(GetType(KhDictionary))
                words(dictionary) = New HashSet(Of String)(File.ReadAllLines(Path.Combine(folder, dictionary.ToString() & ".txt")))
                longestWord = Math.Max(longestWord, words(dictionary).Max(Function(w) w.Length))
            Next
        End Sub

        ''' <summary>
        ''' Returns the segments of text, which joined give it back exactly; each space is a
        ''' segment " " of its own.
        ''' </summary>
        Public Function getBestSegmentations(ByVal text As String, ByVal dictionary As KhDictionary, ByVal algorithm As PLCSearchEngine.SegmentationAlgorithm) As Collection
            Dim result As New Collection
            Dim stretches() As String = text.Split(" "c)
            For k As Integer = 0 To stretches.Length - 1
                If k > 0 Then result.Add(New SegWord With {.Word = " "})
                For Each piece As String In Segment(stretches(k), words(dictionary), algorithm)
                    result.Add(New SegWord With {.Word = piece})
                Next
            Next
            Return result
        End Function

        ''' <summary>
        ''' Splits a stretch without spaces. From each place where a segment may start, ends(i) is
        ''' where its segment ends: LongestSegmentation takes the longest listed word; MaximalMatching
        ''' the choice whose rest covers the most characters with listed words, then has the fewest
        ''' pieces. Text that no listed word covers runs to the next place where a listed word starts.
        ''' </summary>
        Private Function Segment(ByVal s As String, ByVal list As HashSet(Of String), ByVal algorithm As PLCSearchEngine.SegmentationAlgorithm) As List(Of String)
            Dim ends(s.Length) As Integer
            Dim covered(s.Length) As Integer
            Dim pieces(s.Length) As Integer
            Dim nextStart As Integer = s.Length
            For i As Integer = s.Length - 1 To 0 Step -1
                If Not IsBoundary(s, i) Then Continue For
                Dim found As New List(Of Integer)
                For e As Integer = Math.Min(s.Length, i + longestWord) To i + 1 Step -1
                    If IsBoundary(s, e) AndAlso list.Contains(s.Substring(i, e - i)) Then found.Add(e)
                Next
                ' The last choice, k = found.Count, is the piece that no listed word covers.
                For k As Integer = 0 To found.Count
                    Dim e As Integer = If(k < found.Count, found(k), nextStart)
                    Dim c As Integer = covered(e) + If(k < found.Count, e - i, 0)
                    If k = 0 OrElse (algorithm = PLCSearchEngine.SegmentationAlgorithm.MaximalMatching AndAlso
                                     (c > covered(i) OrElse (c = covered(i) AndAlso pieces(e) + 1 < pieces(i)))) Then
                        ends(i) = e
                        covered(i) = c
                        pieces(i) = pieces(e) + 1
                    End If
                Next
                If found.Count > 0 Then nextStart = i
            Next
            Segment = New List(Of String)
            Dim at As Integer = 0
            Do While at < s.Length
                Segment.Add(s.Substring(at, ends(at) - at))
                at = ends(at)
            Loop
        End Function

        ''' <summary>
        ''' A segment starts neither on a combining sign nor right after the coeng sign U+17D2, so a
        ''' Khmer cluster is kept whole.
        ''' </summary>
        Private Function IsBoundary(ByVal s As String, ByVal i As Integer) As Boolean
            If i = 0 OrElse i = s.Length Then Return True
            Dim category As UnicodeCategory = Char.GetUnicodeCategory(s(i))
            Return category <> UnicodeCategory.NonSpacingMark AndAlso category <> UnicodeCategory.SpacingCombiningMark AndAlso s(i - 1) <> ChrW(&H17D2)
        End Function

    End Class

End Namespace
