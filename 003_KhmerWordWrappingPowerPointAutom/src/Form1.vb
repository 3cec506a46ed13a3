Option Explicit On

Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core


''' <summary>
''' Runs as a hidden, disabled form whose Load handler does the whole job and then ends the process.
''' Form1_Load attaches to PowerPoint through initial, creates the word detector, and calls
''' getDataFromPP. That method picks each shape's handling by the first four letters of its name,
''' not by its real type. Plain text shapes, group members and table cells all send their text
''' through ClearZeroSpace and then generateWordWrap, which writes the segmented text back. Any
''' error is shown in a message box, and the program then ends.
''' </summary>
Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Form Variables Declaration "

    ''' <summary>
    ''' Every later read goes through ppapp.ActivePresentation, so pppresent is assigned but
    ''' nothing reads it.
    ''' </summary>
    Private ppapp As Microsoft.Office.Interop.PowerPoint.Application
    Private pppresent As Microsoft.Office.Interop.PowerPoint.Presentation
    ''' <summary>
    ''' These fields serve as the For Each loop variables in getDataFromPP, so they hold the slide
    ''' and shape currently being processed.
    ''' </summary>
    Private slide As Microsoft.Office.Interop.PowerPoint.Slide
    Private shape As Microsoft.Office.Interop.PowerPoint.Shape
    ''' <summary>
    ''' getTableData uses i and j as its row and column counters. It passes them by reference into
    ''' generateWordWrap.
    ''' </summary>
    Private i As Integer
    Private j As Integer
    ''' <summary>
    ''' Form1_Load must create worddetector before getDataFromPP runs, because generateWordWrap
    ''' calls it for every piece of text.
    ''' </summary>
    Private worddetector As PLCErrorWordDetector.ErrorWordDetector

#End Region

#Region " Private Fuctions "

    ''' <summary>
    ''' shapecount means different things by shape kind: for groups it is the number of group items,
    ''' and for text-like shapes it is the number of sentences. Tables are handled entirely inside
    ''' getTableData.
    ''' </summary>
    Private Sub getDataFromPP()

        Try

            If (Me.ppapp.ActivePresentation.Slides.Count > 0) Then

                Dim shapename As String
                Dim shapecount As Integer
                For Each slide In Me.ppapp.ActivePresentation.Slides
                    If slide.Shapes.Count > 0 Then

                        For Each shape In slide.Shapes

                            Dim myshape As Microsoft.Office.Interop.PowerPoint.Shape = shape
                            Dim atype As String
                            shapename = myshape.Name
                            ' The four-letter prefix decides the path. For example, "Group 3"
                            ' gives "Grou", "TextBox 2" gives "Text" and "Rectangle 1" gives
                            ' "Rect".
                            atype = shapename.Substring(0, 4)

                            Dim IndexofGroup As Integer
                            Dim IndexofRow As Integer
                            Dim IndexofColumn As Integer
                            Dim str As String
                            Dim type As String
                            Dim itemname As String

                            'Find the shapecount 
                            ' for Group, Table, Text and Oval Shape
                            Select Case atype
                                Case "Grou", "Tabl"
                                    ' A table, whose name starts with "Tabl", or a group that holds
                                    ' one reaches getTableData here. Setting shapecount to 0 then
                                    ' skips the per-item loop below.
                                    If (myshape.HasTable = MsoTriState.msoFalse) Then
                                        shapecount = myshape.GroupItems.Count
                                    Else
                                        getTableData(shape, shapename)
                                        str = ""
                                        shapecount = 0
                                    End If
                                Case "Text", "Oval", "Rect", "Auto"
                                    If (myshape.HasTextFrame = MsoTriState.msoTrue) Then
                                        shapecount = myshape.TextFrame.TextRange.Sentences().Count
                                    End If
                                Case Else
                                    str = ""
                                    shapecount = 0
                            End Select

                            If shapecount > 0 Then

                                ' The slide and then the shape are selected before any text is
                                ' rewritten.
                                slide.Select()
                                shape.Select()

                                For IndexofGroup = 1 To shapecount
                                    type = shapename.Substring(0, 4)
                                    Select Case type
                                        Case "Grou"
                                            ' For a group item, the whole text of the item is
                                            ' taken at once and is not split into sentences.
                                            itemname = myshape.GroupItems(IndexofGroup).Name
                                            Select Case itemname.Substring(0, 4)
                                                Case "Text", "Oval", "Rect", "Auto"
                                                    str = myshape.GroupItems(IndexofGroup).TextFrame.TextRange.Text
                                                Case Else
                                                    str = ""
                                            End Select
                                        Case "Text", "Oval", "Rect", "Auto"
                                            ' Each sentence is rewritten separately, using its
                                            ' 1-based index.
                                            str = myshape.TextFrame.TextRange.Sentences(IndexofGroup).Text
                                        Case Else
                                            str = ""
                                    End Select

                                    If (str <> "") Then
                                        ' Old zero-width spaces are removed first, so running the
                                        ' tool twice does not double the separators.
                                        generateWordWrap(shape, ClearZeroSpace(str), shapename, IndexofGroup)
                                    End If
                                    str = ""

                                Next

                            End If

                            myshape = Nothing
                            shapecount = 0

                        Next

                    End If
                Next

            Else

                ' With no slides, the message is shown and End stops the program at once.
                MsgBox("There is no slide in PowerPoint presentation." & vbCrLf & _
                "Please add some slides and try again!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Northwind Language Lab")
                End
            End If

        Catch ex As Exception

            MsgBox(ex.Message & vbCrLf & "Exception Source : " & ex.Source, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Northwind Language Lab")
            End

        End Try
    End Sub

    ''' <summary>
    ''' The name prefix in shapename chooses the target, which is a table cell sentence, a whole
    ''' group item, or a sentence of the shape. For tables, IndexofRow and IndexofColumn choose the
    ''' cell and index chooses the sentence.
    ''' </summary>
    Private Sub generateWordWrap(ByVal shape As Microsoft.Office.Interop.PowerPoint.Shape, _
                                ByVal str As String, _
                                ByVal shapename As String, _
                                Optional ByVal index As Integer = Nothing, _
                                Optional ByRef IndexofRow As Integer = 1, _
                                Optional ByRef IndexofColumn As Integer = 1, _
                                Optional ByVal HasTable As Boolean = Nothing)

        Try


            Dim collection As Microsoft.VisualBasic.Collection
            Dim strwrapping As String = ""

            ' The text is segmented against the corporafix dictionary using maximal matching. The
            ' result is a collection of SegWord items.
            collection = worddetector.getBestSegmentations(str, _
            PLCErrorWordDetector.KhDictionary.corporafix, _
            PLCSearchEngine.SegmentationAlgorithm.MaximalMatching)


            Dim strword As PLCErrorWordDetector.SegWord

            ' A zero-width space (U+200B) follows every segment except single spaces. For example,
            ' segments "AB", "C" give "AB" + ZWSP + "C" + ZWSP.
            For Each strword In collection
                If strword.Word <> " " Then
                    strwrapping = strwrapping + strword.Word + ChrW(8203)
                Else
                    strwrapping = strwrapping + strword.Word
                End If
            Next

            Select Case shapename.Substring(0, 4)
                Case "Grou", "Tabl"
                    If HasTable = True Then
                        ' The separator after the final word is dropped, and a final space stays.
                        ' In the example above, the result is "AB" + ZWSP + "C".
                        shape.Table.Cell(IndexofRow, IndexofColumn).Shape.TextFrame.TextRange.Sentences(index).Text = _
                        strwrapping.TrimEnd(ChrW(8203))
                    Else
                        ' A group item keeps its trailing separator because the whole text is
                        ' replaced, not just one sentence.
                        shape.GroupItems(index).TextFrame.TextRange.Text = _
                        strwrapping
                    End If
                Case "Text", "Oval", "Rect", "Auto"
                    shape.TextFrame.TextRange.Sentences(index).Text = _
                    strwrapping.TrimEnd(ChrW(8203))
                ' Any other prefix leaves the shape untouched.
                Case Else
                    Exit Sub
            End Select

        Catch ex As Exception
            ' The exception is rethrown with only its message. It reaches getDataFromPP's handler,
            ' and Source changes to this assembly.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    Private Sub getTableData(ByVal shape As Microsoft.Office.Interop.PowerPoint.Shape, _
                             ByVal shapename As String)

        Dim z As Integer
        Dim str As String

        Try


            With shape
                ' Every cell is visited row by row, and then each sentence in the cell is visited,
                ' starting at 1.
                For Me.i = 1 To .Table.Rows.Count
                    For Me.j = 1 To .Table.Columns.Count
                        If (.Table.Cell(Me.i, Me.j).Shape.TextFrame.TextRange.Sentences().Count > 0) Then
                            For z = 1 To .Table.Cell(Me.i, Me.j).Shape.TextFrame.TextRange.Sentences().Count
                                str = .Table.Cell(Me.i, Me.j).Shape.TextFrame.TextRange.Sentences(z).Text
                                If (str <> "") Then
                                    generateWordWrap(shape, ClearZeroSpace(str), shapename, z, Me.i, Me.j, True)
                                End If
                            Next

                        End If
                    Next
                Next
            End With

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Splitting on U+200B and joining the pieces removes every zero-width space. For example, "ab"
    ''' + ZWSP + "c" splits into "ab", "c" and gives "abc".
    ''' </summary>
    Public Function ClearZeroSpace(ByRef str As String) As String

        Dim cleardata As String
        Dim dataArray() As String
        Dim k As Integer

        Try

            If (str <> "") Then

                dataArray = str.Split(ChrW(8203))

                ' One piece means there was no separator, so the input string is returned
                ' unchanged.
                If dataArray.Length > 1 Then
                    For k = 0 To dataArray.Length - 1
                        cleardata += dataArray(k)
                    Next

                Else
                    Return str
                End If

            End If

            Return cleardata

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' A failure here, for example when PowerPoint is missing or no presentation is open, shows a
    ''' message and ends the program.
    ''' </summary>
    Private Sub initial()

        Try
            Me.ppapp = New Microsoft.Office.Interop.PowerPoint.ApplicationClass()
            Me.pppresent = Me.ppapp.ActivePresentation
        Catch ex As Exception
            Me.ppapp = Nothing
            MsgBox("Microsoft PowerPoint Application not found!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Northwind Language Lab")
            End
        End Try

    End Sub

#End Region

   
    ''' <summary>
    ''' The steps are: attach to PowerPoint, build the detector, process every slide, report
    ''' completion, and end. End runs on both the success path and the failure path, so the form is
    ''' never shown for use.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        initial()

        Try
            worddetector = New PLCErrorWordDetector.ErrorWordDetector(PLCSearchEngine.SegmentationAlgorithm.MaximalMatching)
            getDataFromPP()
            MsgBox("Text wrapping is completed!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Northwind Language Lab")
            End
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & "Exception Source : " & ex.Source, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Northwind Language Lab")
            End
        End Try

    End Sub

End Class
