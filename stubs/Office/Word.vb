' Stand-in for Microsoft Word, a host program that is not rebuilt here: only the members that the
' parts call. The document is a UTF-8 text file named by WORD_DOCUMENT, one paragraph a line,
' written again after each change of text; WORD_SELECTION="start,end" selects characters when
' it opens.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Word

    <ProgId("Word.Application")>
    Public Class Application
        Private Shared runningApplication As Application
        Private ReadOnly document As Document
        Private ReadOnly currentSelection As Selection

        Public Sub New()
        End Sub

        Private Sub New(ByVal path As String)
            document = New Document(path)
            currentSelection = New Selection(document, 0, 0)
            Dim bounds As String = Environment.GetEnvironmentVariable("WORD_SELECTION")
            If Not String.IsNullOrEmpty(bounds) Then
                currentSelection.SetRange(CInt(bounds.Split(","c)(0)), CInt(bounds.Split(","c)(1)))
            End If
        End Sub

        ''' <summary>
        ''' The Word that has WORD_DOCUMENT open, Nothing when the variable is unset.
        ''' </summary>
        Friend Shared Function Running() As Application
            Dim path As String = Environment.GetEnvironmentVariable("WORD_DOCUMENT")
            If String.IsNullOrEmpty(path) Then Return Nothing
            If runningApplication Is Nothing OrElse runningApplication.document.Path <> path Then runningApplication = New Application(path)
            Return runningApplication
        End Function

        Public ReadOnly Property Name As String = "Microsoft Word"
        Public ReadOnly Property CommandBars As New Microsoft.Office.Core.CommandBars

        Public ReadOnly Property ActiveDocument As Document
            Get
                Return document
            End Get
        End Property

        Public ReadOnly Property Selection As Selection
            Get
                Return currentSelection
            End Get
        End Property
    End Class

    Public Class Document
        Friend ReadOnly Path As String
        ''' <summary>
        ''' The whole text; each paragraph ends in its mark, vbCr.
        ''' </summary>
        Friend Text As String
        ''' <summary>
        ''' Ranges handed out, which move with each edit as Word's do.
        ''' </summary>
        Private ReadOnly ranges As New List(Of WeakReference(Of Range))

        Friend Sub New(ByVal path As String)
            Me.Path = path
            Text = String.Concat(IO.File.ReadAllLines(path, System.Text.Encoding.UTF8).Select(Function(line) line & vbCr))
        End Sub

        Friend Sub Track(ByVal range As Range)
            ranges.Add(New WeakReference(Of Range)(range))
        End Sub

        ''' <summary>
        ''' Replaces the characters from start to finish, moves the ranges after them and writes
        ''' the file again.
        ''' </summary>
        Friend Sub Replace(ByVal start As Integer, ByVal finish As Integer, ByVal value As String)
            Text = Text.Substring(0, start) & value & Text.Substring(finish)
            Dim moved = Function(p As Integer) If(p >= finish, p + value.Length - (finish - start), If(p > start, start + value.Length, p))
            Dim range As Range = Nothing
            ranges.RemoveAll(Function(reference) Not reference.TryGetTarget(Nothing))
            For Each reference In ranges
                If reference.TryGetTarget(range) Then range.SetRange(moved(range.Start), moved(range.End))
            Next
            Dim body As String = If(Text.EndsWith(vbCr), Text.Substring(0, Text.Length - 1), Text)
            IO.File.WriteAllLines(Path, body.Split(CChar(vbCr)), New System.Text.UTF8Encoding(False))
        End Sub

        Public Function Range(Optional ByVal Start As Object = Nothing, Optional ByVal [End] As Object = Nothing) As Range
            Return New Range(Me, If(Start Is Nothing, 0, CInt(Start)), If([End] Is Nothing, Text.Length, CInt([End])))
        End Function

        Public ReadOnly Property Paragraphs As Paragraphs
            Get
                Return New Paragraphs(Me)
            End Get
        End Property
    End Class

    Public Class Paragraphs
        Private ReadOnly document As Document
        Private ReadOnly ends As New List(Of Integer)

        Friend Sub New(ByVal document As Document)
            Me.document = document
            For i As Integer = 0 To document.Text.Length - 1
                If document.Text(i) = vbCr Then ends.Add(i + 1)
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return ends.Count
            End Get
        End Property

        ''' <summary>
        ''' One-based, as Word's collections are.
        ''' </summary>
        Public Function Item(ByVal Index As Integer) As Paragraph
            Return New Paragraph(document.Range(If(Index = 1, 0, ends(Index - 2)), ends(Index - 1)))
        End Function
    End Class

    Public Class Paragraph
        Public ReadOnly Range As Range

        Friend Sub New(ByVal range As Range)
            Me.Range = range
        End Sub
    End Class

    Public Class Range
        Protected ReadOnly document As Document
        Private first, last As Integer

        Friend Sub New(ByVal document As Document, ByVal start As Integer, ByVal finish As Integer)
            Me.document = document
            first = start
            last = finish
            document.Track(Me)
        End Sub

        Public ReadOnly Property Start As Integer
            Get
                Return first
            End Get
        End Property

        Public ReadOnly Property [End] As Integer
            Get
                Return last
            End Get
        End Property

        Public Sub SetRange(ByVal Start As Integer, ByVal [End] As Integer)
            first = Start
            last = [End]
        End Sub

        ''' <summary>
        ''' Setting it replaces the range's characters in the document; the range then holds the
        ''' new text.
        ''' </summary>
        Public Property Text As String
            Get
                Return document.Text.Substring(first, last - first)
            End Get
            Set(ByVal value As String)
                Dim start As Integer = first
                document.Replace(first, last, value)
                SetRange(start, start + value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Word's words: a run of letters, marks or digits with the spaces after it; any other
        ''' character alone, the paragraph mark among them.
        ''' </summary>
        Public ReadOnly Property Words As Words
            Get
                Dim found As New Words
                Dim i As Integer = first
                While i < last
                    Dim j As Integer = i + 1
                    If IsWordCharacter(document.Text(i)) Then
                        While j < last AndAlso IsWordCharacter(document.Text(j))
                            j += 1
                        End While
                        While j < last AndAlso document.Text(j) = " "c
                            j += 1
                        End While
                    End If
                    found.Add(New Range(document, i, j))
                    i = j
                End While
                Return found
            End Get
        End Property

        Private Shared Function IsWordCharacter(ByVal c As Char) As Boolean
            Select Case Char.GetUnicodeCategory(c)
                Case Globalization.UnicodeCategory.NonSpacingMark, Globalization.UnicodeCategory.SpacingCombiningMark, Globalization.UnicodeCategory.EnclosingMark
                    Return True
            End Select
            Return Char.IsLetterOrDigit(c)
        End Function
    End Class

    Public Class Selection
        Inherits Range

        Friend Sub New(ByVal document As Document, ByVal start As Integer, ByVal finish As Integer)
            MyBase.New(document, start, finish)
        End Sub

        Public Sub [Select]()
        End Sub
    End Class

    Public Class Words
        Private ReadOnly ranges As New List(Of Range)

        Friend Sub Add(ByVal range As Range)
            ranges.Add(range)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return ranges.Count
            End Get
        End Property

        ''' <summary>
        ''' One-based, as Word's collections are.
        ''' </summary>
        Public Function Item(ByVal Index As Integer) As Range
            Return ranges(Index - 1)
        End Function
    End Class

    ''' <summary>
    ''' Only declared by the parts, never used.
    ''' </summary>
    Public Class Sentences
    End Class
End Namespace
