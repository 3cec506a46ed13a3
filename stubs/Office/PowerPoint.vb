' Stand-in for Microsoft PowerPoint, a host program that is not rebuilt here: a plain replacement
' holding only the members that 003 calls. The presentation it has open is the XML file named by
' the environment variable POWERPOINT_PRESENTATION, for example
'   <presentation><slide>
'     <shape name="TextBox 1">text</shape>
'     <shape name="Group 2"><shape name="TextBox 3">text</shape></shape>
'     <shape name="Group 4"><table><row><cell>text</cell></row></table></shape>
'   </slide></presentation>
' Each change of text is written back to that file at once.
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    Public Class Application

        Private presentation As Presentation

        ''' <summary>
        ''' Opens the presentation on first use; throws when the file is not named or not there.
        ''' </summary>
        Public ReadOnly Property ActivePresentation As Presentation
            Get
                If presentation Is Nothing Then presentation = New Presentation(Environment.GetEnvironmentVariable("POWERPOINT_PRESENTATION"))
                Return presentation
            End Get
        End Property

    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Presentation

        Private ReadOnly xml As XDocument

        Public Sub New(ByVal path As String)
            xml = XDocument.Load(path, LoadOptions.SetBaseUri)
        End Sub

        Public ReadOnly Property Slides As List(Of Slide)
            Get
                Return xml.Root.Elements("slide").Select(Function(e) New Slide(e)).ToList()
            End Get
        End Property

    End Class

    Public Class Slide

        Private ReadOnly xml As XElement

        Public Sub New(ByVal xml As XElement)
            Me.xml = xml
        End Sub

        Public ReadOnly Property Shapes As Shapes
            Get
                Return New Shapes(xml)
            End Get
        End Property

        ''' <summary>The stand-in has no window in which to show a selection.</summary>
        Public Sub [Select]()
        End Sub

    End Class

    ''' <summary>The shapes held by a slide or a group, counted from 1.</summary>
    Public Class Shapes
        Inherits List(Of Shape)

        Public Sub New(ByVal holder As XElement)
            MyBase.New(holder.Elements("shape").Select(Function(e) New Shape(e)))
        End Sub

        Default Public Shadows ReadOnly Property Item(ByVal index As Integer) As Shape
            Get
                Return MyBase.Item(index - 1)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A shape holds its text, or group items (shapes), or a table; a table cell is a shape too.
    ''' </summary>
    Public Class Shape

        Private ReadOnly xml As XElement

        Public Sub New(ByVal xml As XElement)
            Me.xml = xml
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return xml.@name
            End Get
        End Property

        Public ReadOnly Property HasTextFrame As MsoTriState
            Get
                Return If(xml.HasElements, MsoTriState.msoFalse, MsoTriState.msoTrue)
            End Get
        End Property

        Public ReadOnly Property HasTable As MsoTriState
            Get
                Return If(xml.Element("table") Is Nothing, MsoTriState.msoFalse, MsoTriState.msoTrue)
            End Get
        End Property

        Public ReadOnly Property TextFrame As TextFrame
            Get
                Return New TextFrame With {.TextRange = New TextRange(xml, 0, xml.Value.Length, 1)}
            End Get
        End Property

        Public ReadOnly Property GroupItems As Shapes
            Get
                Return New Shapes(xml)
            End Get
        End Property

        Public ReadOnly Property Table As Table
            Get
                Return New Table(xml.Element("table"))
            End Get
        End Property

        ''' <summary>The stand-in has no window in which to show a selection.</summary>
        Public Sub [Select]()
        End Sub

    End Class

    Public Class TextFrame
        Public TextRange As TextRange
    End Class

    Public Class Table

        Private ReadOnly xml As XElement

        Public Sub New(ByVal xml As XElement)
            Me.xml = xml
        End Sub

        Public ReadOnly Property Rows As List(Of XElement)
            Get
                Return xml.Elements("row").ToList()
            End Get
        End Property

        Public ReadOnly Property Columns As List(Of XElement)
            Get
                Return xml.Element("row").Elements("cell").ToList()
            End Get
        End Property

        Public Function Cell(ByVal row As Integer, ByVal column As Integer) As Cell
            Return New Cell With {.Shape = New Shape(Rows(row - 1).Elements("cell")(column - 1))}
        End Function

    End Class

    Public Class Cell
        Public Shape As Shape
    End Class

    ''' <summary>
    ''' A stretch of a shape's text: all of it, or one sentence. Count is the number of items the
    ''' range holds.
    ''' </summary>
    Public Class TextRange

        Private ReadOnly xml As XElement
        Private ReadOnly start As Integer
        Private ReadOnly length As Integer
        Public ReadOnly Count As Integer

        Public Sub New(ByVal xml As XElement, ByVal start As Integer, ByVal length As Integer, ByVal count As Integer)
            Me.xml = xml
            Me.start = start
            Me.length = length
            Me.Count = count
        End Sub

        ''' <summary>Writing replaces just this stretch and saves the presentation.</summary>
        Public Property Text As String
            Get
                Return xml.Value.Substring(start, length)
            End Get
            Set(ByVal value As String)
                xml.Value = xml.Value.Substring(0, start) & value & xml.Value.Substring(start + length)
                xml.Document.Save(New Uri(xml.Document.BaseUri).LocalPath)
            End Set
        End Property

        ''' <summary>
        ''' Without an index, the range of all sentences; with one, that sentence, counted from 1.
        ''' A sentence ends after . ! ? ។ or ៕ together with the spaces (zero-width ones too) that
        ''' follow, or at a line break.
        ''' </summary>
        Public Function Sentences(Optional ByVal index As Integer = 0) As TextRange
            Dim s As String = Text
            Dim ends As New List(Of Integer)
            Dim at As Integer = 0
            Do While at < s.Length
                Dim c As Char = s(at)
                at += 1
                If ".!?។៕".Contains(c) Then
                    Do While at < s.Length AndAlso (s(at) = " "c OrElse s(at) = ChrW(&H200B))
                        at += 1
                    Loop
                End If
                If at = s.Length OrElse (".!?។៕" & vbCrLf).Contains(c) Then ends.Add(at)
            Loop
            If index = 0 Then Return New TextRange(xml, start, length, ends.Count)
            Dim first As Integer = If(index = 1, 0, ends(index - 2))
            Return New TextRange(xml, start + first, ends(index - 1) - first, 1)
        End Function

    End Class

End Namespace
