Imports Microsoft.Office.Core

Public Class Form1

    ''' <summary>
    ''' Shared with Wrap, which fills it with each segmentation result, so its contents are only
    ''' valid until the next Wrap call.
    ''' </summary>
    Dim result As Collection
    Dim khmerworddetector As PLCErrorWordDetector.ErrorWordDetector
    Dim TmpWord As PLCErrorWordDetector.SegWord
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    <STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New Form1)
    End Sub
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Must be created before WordWrap runs, because Wrap calls it for every word.
            khmerworddetector = New PLCErrorWordDetector.ErrorWordDetector(0)

            WordWrap()

            ' End runs after both success and failure, so the form never stays open; all the work
            ' happens in this Load handler.
            MsgBox("Already finished Line breaking", MsgBoxStyle.Information, "Sample Language Team")
        Catch ex As Exception
            MsgBox(ex.Message & _
                   ControlChars.CrLf & _
                   "Exception Source : " & ex.Source, _
                        MsgBoxStyle.Critical, "Sample Language Team")
            End
        End Try
        End
    End Sub
    ''' <summary>
    ''' The argument is late-bound; passing the whole document range removes every ChrW(8203), so
    ''' earlier breaks are not doubled when new ones are inserted.
    ''' </summary>
    Sub NormalizeZeroSpace(ByVal wrng)
        Try
            With wrng.Find
                System.Windows.Forms.Application.DoEvents()
                .ClearFormatting()
                .Text = ChrW(8203)
                .Replacement.Text = ""
                .Forward = True
                .Wrap = Word.WdFindWrap.wdFindContinue
                .Format = True
                .MatchCase = False
                .MatchWholeWord = False
                .MatchWildcards = False
                .MatchSoundsLike = False
                .MatchAllWordForms = False
                .Execute(Replace:=Word.WdReplace.wdReplaceAll)
            End With
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub
    Sub WordWrap()
        Dim strResult As String = ""
        Try

            Dim prg As Word.Paragraph
            Dim ItemRange As Word.Range

            ' GetObject without a path attaches to an already running Word instance; if none is
            ' running it throws, and Form1_Load reports the error.
            Dim appWordApp As Word.Application = CType(GetObject(, "Word.Application"), Word.Application)
            Dim docActive As Word.Document = appWordApp.ActiveDocument
            Dim FirstPos As Integer = 0
            appWordApp.Visible = True
            NormalizeZeroSpace(docActive.Range())
            SendKeys.Send("%")

            ' FirstPos is reset only here, so it carries from one paragraph into the next as the
            ' absolute start of the text not yet processed.
            FirstPos = 0
            For Each prg In docActive.Paragraphs
                Dim ItemParagraph As Word.Range = prg.Range
                Dim intWord As Integer = 1
                Dim oWordsCol As Word.Words
                oWordsCol = ItemParagraph.Words
                Do
                    ' Narrows the range to the unprocessed rest of the paragraph, so Item(1) is
                    ' always the next word to handle.
                    ItemParagraph.SetRange(FirstPos, prg.Range.End)
                    If Char.IsLetter(oWordsCol.Item(intWord).Text(0)) Then
                        oWordsCol.Item(intWord).Select()

                        strResult = Wrap(oWordsCol.Item(intWord).Text)
                        oWordsCol.Item(intWord).Text = strResult

                        ' Skips past the rewritten text; for example, two segments of lengths 1
                        ' and 2 give 1+1+2+1 = 5 characters, so FirstPos = Start + 5.
                        FirstPos = ItemParagraph.Start + strResult.Length
                    Else
                        ' A word that does not start with a letter is passed over one character at
                        ' a time.
                        FirstPos = ItemParagraph.Start + 1
                    End If
                Loop While ItemParagraph.Words.Count > 1
                oWordsCol = Nothing
            Next
            appWordApp = Nothing
            docActive = Nothing
            ItemRange = Nothing
            prg = Nothing

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Function Wrap(ByVal WordString As String) As String
        Dim str As String = ""
        Try
            result = khmerworddetector.getBestSegmentations(WordString, 1, 0)

            For Each TmpWord In result
                If TmpWord.Word.Length > 0 Then
                    ' A break follows every non-empty segment, including the last; an empty result
                    ' returns "".
                    str = str & TmpWord.Word & ChrW(8203)
                End If
            Next
            Return str
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

End Class
