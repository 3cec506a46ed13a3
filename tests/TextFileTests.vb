' Drives the text-file window through its buttons, with Answering standing in for the user at each
' file dialog and message box. Each test gets its own window, shown by the constructor, and a new
' folder in the temporary path. Dispose closes the window and then deletes the folder with
' everything in it.
Imports khWordWrap_textfile

Public Class TextFileTests
    Implements IDisposable

    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Private ReadOnly window As New KhWordWrap

    Public Sub New()
        window.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        window.Dispose()
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub BrowseFillsTheInputAndSuggestsTheOutputName()
        Dim input As String = Path.Combine(folder, "my.story.txt")
        File.WriteAllText(input, "ខ្ញុំ")
        ' The one name answers the open dialog. The suggested output name puts (wrapped) before
        ' the last extension only, as my.story.txt shows.
        Answering(Sub() window.bntBrowse.PerformClick(), input)
        Assert.Equal(input, window.tbInputFile.Text)
        Assert.Equal(Path.Combine(folder, "my.story(wrapped).txt"), window.tbOutputfile.Text)
    End Sub

    <Fact>
    Public Sub SaveToPicksTheOutputAndCancelKeepsTheBox()
        window.tbOutputfile.Text = Path.Combine(folder, "old.txt")
        ' An empty name cancels the save dialog, which must leave the earlier output path in the
        ' box.
        Answering(Sub() window.bntSaveto.PerformClick(), "")
        Assert.Equal(Path.Combine(folder, "old.txt"), window.tbOutputfile.Text)
        Answering(Sub() window.bntSaveto.PerformClick(), Path.Combine(folder, "new.txt"))
        Assert.Equal(Path.Combine(folder, "new.txt"), window.tbOutputfile.Text)
    End Sub

    <Fact>
    Public Sub WrapMarksEachSegmentButSpaces()
        window.tbInputFile.Text = Path.Combine(folder, "in.txt")
        window.tbOutputfile.Text = Path.Combine(folder, "out.txt")
        ' An old mark, a longest match (សាលារៀន over សាលា), a space, unlisted text (abc) and a
        ' cluster that a listed word (ក) must not split (កាត់).
        File.WriteAllText(window.tbInputFile.Text, "ខ្ញុំ" & ChrW(&H200B) & "ទៅសាលារៀន abcខ្ញុំទៅកាត់")
        ' Answering returns the text of each message box that the click opened.
        Dim messages As List(Of String) = Answering(Sub() window.bntWraptext.PerformClick())
        Assert.Equal({"Already finished wrapping..."}, messages)
        ' Every segment except a space is followed by one zero-width space, the last one too,
        ' which is why the list ends with an empty string. The zero-width space already in the
        ' input is not doubled.
        Assert.Equal(String.Join(ChrW(&H200B), {"ខ្ញុំ", "ទៅ", "សាលារៀន", " abc", "ខ្ញុំ", "ទៅ", "កាត់", ""}), File.ReadAllText(window.tbOutputfile.Text))
        ' The input is released once it has been read.
        File.WriteAllText(window.tbInputFile.Text, "")
    End Sub

    <Fact>
    Public Sub WrapOfAMissingInputSaysSo()
        window.tbInputFile.Text = Path.Combine(folder, "missing.txt")
        window.tbOutputfile.Text = Path.Combine(folder, "out.txt")
        Dim messages As List(Of String) = Answering(Sub() window.bntWraptext.PerformClick())
        Assert.StartsWith("The source file does not exist..", messages.Single())
        ' A missing input must stop the job before any output file is written.
        Assert.False(File.Exists(window.tbOutputfile.Text))
    End Sub

    <Fact>
    Public Sub QuitClosesTheWindow()
        window.bntQuit.PerformClick()
        Assert.True(window.IsDisposed)
    End Sub

End Class
