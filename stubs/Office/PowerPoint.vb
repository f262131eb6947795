' Stand-in for Microsoft PowerPoint, a host program that is not rebuilt here: only the members that
' the parts call. The active presentation is a UTF-8 text file named by POWERPOINT_PRESENTATION, a
' line a shape "slide<TAB>shape name<TAB>text" or a table cell
' "slide<TAB>shape name<TAB>row<TAB>column<TAB>text", written again after each change.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.PowerPoint

    <ProgId("PowerPoint.Application")>
    Public Class Application
        Private Shared runningApplication As Application
        Private ReadOnly presentation As Presentation

        Public Sub New()
        End Sub

        Private Sub New(ByVal path As String)
            presentation = New Presentation(Me, path)
        End Sub

        ''' <summary>
        ''' The PowerPoint that has POWERPOINT_PRESENTATION open, Nothing when the variable is unset.
        ''' </summary>
        Friend Shared Function Running() As Application
            Dim path As String = Environment.GetEnvironmentVariable("POWERPOINT_PRESENTATION")
            If String.IsNullOrEmpty(path) Then Return Nothing
            If runningApplication Is Nothing OrElse runningApplication.presentation.Path <> path Then runningApplication = New Application(path)
            Return runningApplication
        End Function

        Public ReadOnly Property Name As String = "Microsoft PowerPoint"
        Public ReadOnly Property CommandBars As New Microsoft.Office.Core.CommandBars

        Public ReadOnly Property ActivePresentation As Presentation
            Get
                Return presentation
            End Get
        End Property

        ''' <summary>
        ''' The slide and the shape selected last.
        ''' </summary>
        Public Property SelectedSlide As Slide
        ''' <summary>
        ''' PowerPoint itself has no such properties and reports the selection through
        ''' ActiveWindow.Selection; in this stub, Select on a slide or shape only records it here
        ''' for the tests to read.
        ''' </summary>
        Public Property SelectedShape As Shape
    End Class

    ''' <summary>
    ''' One line of the file: a shape's text, or a table cell's when Row is above 0.
    ''' </summary>
    Friend Class Entry
        Public Slide, Row, Column As Integer
        Public Name, Text As String
    End Class

    Public Class Presentation
        Friend ReadOnly Application As Application
        Friend ReadOnly Path As String
        Private ReadOnly entries As New List(Of Entry)

        Friend Sub New(ByVal application As Application, ByVal path As String)
            Me.Application = application
            Me.Path = path
            For Each line As String In IO.File.ReadAllLines(path, System.Text.Encoding.UTF8)
                Dim f() As String = line.Split(CChar(vbTab))
                If f.Length = 5 Then
                    entries.Add(New Entry With {.Slide = CInt(f(0)), .Name = f(1), .Row = CInt(f(2)), .Column = CInt(f(3)), .Text = f(4)})
                Else
                    entries.Add(New Entry With {.Slide = CInt(f(0)), .Name = f(1), .Text = f(2)})
                End If
            Next
        End Sub

        Friend Sub Save()
            IO.File.WriteAllLines(Path, entries.Select(Function(e) e.Slide & vbTab & e.Name & vbTab &
                If(e.Row > 0, e.Row & vbTab & e.Column & vbTab, "") & e.Text), New System.Text.UTF8Encoding(False))
        End Sub

        ''' <summary>
        ''' A plain list rebuilt on each read, offering only enumeration, unlike PowerPoint's Slides
        ''' collection, which also has Count and Item.
        ''' </summary>
        Public ReadOnly Property Slides As IEnumerable
            Get
                Return entries.Select(Function(e) e.Slide).Distinct().OrderBy(Function(n) n).
                    Select(Function(n) New Slide(Me, n, entries.Where(Function(e) e.Slide = n).ToList())).ToList()
            End Get
        End Property
    End Class

    Public Class Slide
        Private ReadOnly presentation As Presentation
        ''' <summary>
        ''' The number written in the file, so a file with slides 1 and 3 gives indexes 1 and 3,
        ''' unlike PowerPoint, where SlideIndex is the slide's position.
        ''' </summary>
        Public ReadOnly SlideIndex As Integer
        Private ReadOnly entries As List(Of Entry)

        Friend Sub New(ByVal presentation As Presentation, ByVal index As Integer, ByVal entries As List(Of Entry))
            Me.presentation = presentation
            SlideIndex = index
            Me.entries = entries
        End Sub

        ''' <summary>
        ''' A shape a name, in the order of the file; a shape with cell lines is a table.
        ''' </summary>
        Public ReadOnly Property Shapes As IEnumerable
            Get
                Return entries.Select(Function(e) e.Name).Distinct().Select(Function(name)
                    Dim own = entries.Where(Function(e) e.Name = name).ToList()
                    Return New Shape(presentation, own, own(0).Row > 0)
                End Function).ToList()
            End Get
        End Property

        Public Sub [Select]()
            presentation.Application.SelectedSlide = Me
        End Sub
    End Class

    Public Class Shape
        Private ReadOnly presentation As Presentation
        Private ReadOnly entries As List(Of Entry)
        ''' <summary>
        ''' Boolean in this stub, whereas PowerPoint's HasTable and HasTextFrame are MsoTriState
        ''' values.
        ''' </summary>
        Public ReadOnly HasTable As Boolean

        Friend Sub New(ByVal presentation As Presentation, ByVal entries As List(Of Entry), ByVal isTable As Boolean)
            Me.presentation = presentation
            Me.entries = entries
            HasTable = isTable
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return entries(0).Name
            End Get
        End Property

        Public ReadOnly Property HasTextFrame As Boolean
            Get
                Return Not HasTable
            End Get
        End Property

        Public ReadOnly Property TextFrame As TextFrame
            Get
                Return New TextFrame(New TextRange(presentation, entries(0)))
            End Get
        End Property

        Public ReadOnly Property Table As Table
            Get
                Return New Table(presentation, entries)
            End Get
        End Property

        Public Sub [Select]()
            presentation.Application.SelectedShape = Me
        End Sub
    End Class

    Public Class TextFrame
        Public ReadOnly TextRange As TextRange

        Friend Sub New(ByVal range As TextRange)
            TextRange = range
        End Sub
    End Class

    Public Class TextRange
        Private ReadOnly presentation As Presentation
        Private ReadOnly entry As Entry

        Friend Sub New(ByVal presentation As Presentation, ByVal entry As Entry)
            Me.presentation = presentation
            Me.entry = entry
        End Sub

        Public Property Text As String
            Get
                Return entry.Text
            End Get
            Set(ByVal value As String)
                entry.Text = value
                ' Each set rewrites the whole file, whereas PowerPoint changes only the open
                ' presentation until it is saved.
                presentation.Save()
            End Set
        End Property
    End Class

    Public Class Table
        Private ReadOnly presentation As Presentation
        Private ReadOnly cells As List(Of Entry)

        Friend Sub New(ByVal presentation As Presentation, ByVal cells As List(Of Entry))
            Me.presentation = presentation
            Me.cells = cells
        End Sub

        Public ReadOnly Property Rows As Rows
            Get
                Return New Rows With {.Count = cells.Max(Function(c) c.Row)}
            End Get
        End Property

        Public ReadOnly Property Columns As Columns
            Get
                Return New Columns With {.Count = cells.Max(Function(c) c.Column)}
            End Get
        End Property

        ''' <summary>
        ''' One-based, as PowerPoint's tables are; the file lists each cell.
        ''' </summary>
        Public Function Cell(ByVal Row As Integer, ByVal Column As Integer) As Cell
            Dim entry As Entry = cells.First(Function(c) c.Row = Row AndAlso c.Column = Column)
            Return New Cell With {.Shape = New Shape(presentation, New List(Of Entry) From {entry}, False)}
        End Function
    End Class

    Public Class Cell
        Public Shape As Shape
    End Class

    Public Class Rows
        Public Count As Integer
    End Class

    Public Class Columns
        Public Count As Integer
    End Class
End Namespace
