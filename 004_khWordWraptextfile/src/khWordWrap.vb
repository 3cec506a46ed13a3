Imports PLCErrorWordDetector
Imports PLCSearchEngine
Imports System.IO
Imports System.Text

''' <summary>
''' Form that reads a text file, inserts U+200B zero-width spaces between the words found by the
''' detector, and writes the result to the output path.
''' </summary>
Public Class KhWordWrap

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public khmerworddetector As ErrorWordDetector

    ''' <summary>
    ''' Builds the detector once per form, before any button can use it; if the constructor throws,
    ''' the message is shown and the application ends.
    ''' </summary>
    Private Sub KhWordWrap_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            khmerworddetector = New ErrorWordDetector(SegmentationAlgorithm.LongestSegmentation)
        Catch ex As Exception
            MsgBox(ex.Message + ControlChars.CrLf + "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Sample Language Lab")
            End
        End Try
    End Sub

    Private Sub bntQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntQuit.Click
        Me.Close()
    End Sub

    Private Sub bntBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntBrowse.Click
        Dim tmpFilename As String = ""
        Try
            Dim tmpInputDirectory As String = tbInputFile.Text
            Dim tmpChars() As Char = tmpInputDirectory.ToCharArray()

            ' Only a path whose second character is a colon, such as C:\docs, becomes the dialog's
            ' start folder.
            If tmpChars.Length > 1 AndAlso tmpChars(1) = ":" Then
                OpenFileDialog2.InitialDirectory = tmpInputDirectory
            End If
            OpenFileDialog2.Filter = "txt files (*.txt)|*.txt"
            If OpenFileDialog2.ShowDialog() = DialogResult.OK Then
                tbInputFile.Text = OpenFileDialog2.FileName
                'filename(without extension)
                tmpFilename = getFileNameWithoutExtension(OpenFileDialog2.FileName)
                ' The output name is suggested from the input name, so C:\a\story.txt gives
                ' C:\a\story(wrapped).txt.
                tmpFilename = tmpFilename & "(wrapped).txt"
                tbOutputfile.Text = tmpFilename
            End If
        Catch ex As Exception
            MsgBox(ex.Message + ControlChars.CrLf + "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Sample Language Lab")
        End Try
    End Sub

    Private Sub bntSaveto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntSaveto.Click
        Dim InitialDirectory As String
        Try
            SaveFileDialog1.Filter = "txt files (*.txt)|*.txt"
            If tbOutputfile.Text <> "" Then
                InitialDirectory = tbOutputfile.Text
                SaveFileDialog1.InitialDirectory = tbOutputfile.Text
            End If
            ' On Cancel the box keeps the value it had before the dialog opened, or becomes empty
            ' if it was empty.
            If SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then
                tbOutputfile.Text = InitialDirectory
            Else
                tbOutputfile.Text = SaveFileDialog1.FileName
            End If
        Catch ex As Exception
            MsgBox(ex.Message + ControlChars.CrLf + "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Sample Language Lab")
        End Try
    End Sub

    Private Sub bntWraptext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntWraptext.Click
        Try
            lbProcessing.Text = "Processing..."
            Dim dStart As DateTime = Now()
            Dim olWord As Collection

            ' Existing U+200B marks are removed before segmenting, so each word gets exactly one
            ' mark even when the input was already wrapped.
            olWord = Me.khmerworddetector.getBestSegmentations(Me.getFileContent(tbInputFile.Text).Replace(ChrW(&H200B), ""), KhDictionary.KhmerCorrector, SegmentationAlgorithm.LongestSegmentation)
            Dim strOutput As String
            Dim liWord As SegWord
            For Each liWord In olWord
                ' A segment that begins with a space already gives a break point, so it gets no
                ' mark; words A, B and " C" become A, U+200B, B, U+200B, space, C.
                If liWord.Word.Chars(0) = " " Then
                    strOutput += liWord.Word
                Else
                    strOutput += liWord.Word + ChrW(&H200B)
                End If

            Next

            ' strOutput starts as Nothing, which VB concatenation treats as an empty string, so an
            ' empty segment list writes an empty file.
            writeToFile(tbOutputfile.Text, strOutput)
            lbProcessing.Text = ""
            MsgBox("Already finished wrapping...", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Sample Language Lab")
            olWord = Nothing
        Catch ex As Exception
            lbProcessing.Text = ""
            MsgBox(ex.Message + ControlChars.CrLf + "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Sample Language Lab")
        End Try
    End Sub
    ''' <summary>
    ''' Reads the whole file using the system's default ANSI encoding. Any failure, such as a
    ''' missing file or a denied path, is rethrown as the same single message.
    ''' </summary>
    Private Function getFileContent(ByVal fileName As String) As String
        Dim sr As StreamReader
        Dim strReturn As String = ""
        Try
            sr = File.OpenText(fileName)
            Dim sr1 As StreamReader = New StreamReader(fileName, System.Text.Encoding.Default)
            strReturn = sr1.ReadToEnd()
            sr1.Close()
            sr.Close()
        Catch
            Throw New Exception("The source file does not exist..")

        End Try

        getFileContent = strReturn
    End Function
    ''' <summary>
    ''' StreamWriter(path) creates or overwrites the file and writes UTF-8. Any failure is rethrown
    ''' with the same message that getFileContent uses.
    ''' </summary>
    Private Sub writeToFile(ByVal fileWrite As String, ByVal output As String)
        Try
            Dim fwriter As StreamWriter = New StreamWriter(fileWrite)
            fwriter.Write(output)
            fwriter.Close()
        Catch
            Throw New Exception("The source file does not exist..")
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when both dialogs have CheckFileExists set; each Exit Function returns the
    ''' default False.
    ''' </summary>
    Private Function checkFilesExist() As Boolean
        If OpenFileDialog2.CheckFileExists = False Then
            MsgBox("File does not exists.Please insert text file document and try again!")
            Exit Function
        End If
        If SaveFileDialog1.CheckFileExists = False Then Exit Function
        Return True
    End Function
    ''' <summary>
    ''' Removes the last extension by splitting on dots and joining every part except the last, so
    ''' C:\a\b.c.txt gives C:\a\b.c. A name with no dot is returned unchanged.
    ''' </summary>
    Private Function getFileNameWithoutExtension(ByVal filename As String) As String
        Dim tmpfilename() As String = Nothing
        Dim strTmpFilename As String
        Dim i As Integer
        Try
            tmpfilename = filename.Split("."c)
            If tmpfilename.Length = 1 Then
                getFileNameWithoutExtension = tmpfilename(0)
                Exit Function
            End If
            For i = 0 To tmpfilename.Length - 2
                strTmpFilename += tmpfilename(i) + "."
            Next
            ' Removes the trailing dot that the loop adds after the final kept part.
            strTmpFilename = strTmpFilename.Remove(strTmpFilename.Length - 1, 1)
            getFileNameWithoutExtension = strTmpFilename
        Catch ex As Exception
            MsgBox(ex.Message + ControlChars.CrLf + "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Sample Language Lab")
            Exit Function
        End Try
    End Function

End Class
