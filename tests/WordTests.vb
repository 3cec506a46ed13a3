' Checks that Form1.WordWrap inserts zero-width spaces into the file named by WORD_DOCUMENT, and
' that it throws when that variable is cleared.
Imports Khmer_Line_breaking
Imports PLCErrorWordDetector

Public Class WordTests

    <Fact>
    Public Sub MarksTheSegmentsOfEachWordThatBeginsWithALetter()
        Dim document As String = Path.GetTempFileName()
        File.WriteAllLines(document, {"ខ្ញុំ" & ChrW(&H200B) & "ទៅសាលារៀន 123 abc", "យើងចេះដឹងខ្លួន"})
        Environment.SetEnvironmentVariable("WORD_DOCUMENT", document)
        Using form As New Form1
            SetPrivate(form, "khmerworddetector", New ErrorWordDetector(0))
            form.WordWrap()
        End Using
        ' Zero-width spaces are shown as "|" for the comparison; the one already after the first
        ' word still appears only once.
        Assert.Equal({"ខ្ញុំ|ទៅ|សាលារៀន| |123 abc|", "យើង|ចេះដឹង|ខ្លួន|"}, File.ReadAllLines(document).Select(Function(line) line.Replace(ChrW(&H200B), "|")))
        ' A failing Assert throws first, so the temp file is deleted only when the test passes.
        File.Delete(document)
    End Sub

    <Fact>
    Public Sub WithoutADocumentWordIsNotFound()
        Environment.SetEnvironmentVariable("WORD_DOCUMENT", Nothing)
        Using form As New Form1
            Assert.Equal("Cannot create ActiveX component.", Assert.Throws(Of Exception)(Sub() form.WordWrap()).Message)
        End Using
    End Sub

End Class
