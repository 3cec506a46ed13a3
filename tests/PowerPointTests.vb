Imports Khmer_WordWrapping_PowerPoint_Automation
Imports PLCErrorWordDetector
Imports PLCSearchEngine

Public Class PowerPointTests

    <Fact>
    Public Sub WrapsTextShapesGroupItemsAndTableCellsByTheirNames()
        Dim presentation As String = Path.GetTempFileName()
        ' A text shape of two sentences, one with an old mark, and ចេះដឹងខ្លួន, which maximal
        ' matching splits as ចេះ + ដឹងខ្លួន where longest matching would take ចេះដឹង; a group with
        ' a text item; a group holding a table; a table; a shape of another name.
        File.WriteAllText(presentation, "<presentation><slide>" &
            "<shape name=""TextBox 1"">ខ្ញុំ" & ChrW(&H200B) & "ទៅសាលារៀន។ យើងចេះដឹងខ្លួន</shape>" &
            "<shape name=""Group 2""><shape name=""Oval 3"">ផ្ទះធំ</shape></shape>" &
            "<shape name=""Group 4""><table><row><cell>ខ្ញុំទៅ។ មក</cell><cell>ទឹក</cell></row></table></shape>" &
            "<shape name=""Table 6""><table><row><cell>ផ្ទះធំ</cell></row></table></shape>" &
            "<shape name=""Title 5"">ខ្ញុំទៅ</shape></slide></presentation>")
        Environment.SetEnvironmentVariable("POWERPOINT_PRESENTATION", presentation)
        Using form As New Form1
            CallPrivate(form, "initial")
            SetPrivate(form, "worddetector", New ErrorWordDetector(SegmentationAlgorithm.MaximalMatching))
            Assert.Empty(Answering(Sub() CallPrivate(form, "getDataFromPP")))
        End Using
        Dim texts = XDocument.Load(presentation).Descendants().Where(Function(e) Not e.HasElements).Select(Function(e) e.Value.Replace(ChrW(&H200B), "|"))
        Assert.Equal({"ខ្ញុំ|ទៅ|សាលារៀន|។| យើង|ចេះ|ដឹងខ្លួន", "ផ្ទះ|ធំ|", "ខ្ញុំ|ទៅ|។| មក", "ទឹក", "ផ្ទះ|ធំ", "ខ្ញុំទៅ"}, texts)
        File.Delete(presentation)
    End Sub

End Class
