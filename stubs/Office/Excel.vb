' Stand-in for Microsoft Excel, a host program that is not rebuilt here: only the members that the
' parts call. The active sheet is a UTF-8 text file named by EXCEL_WORKBOOK, one item a line,
' "address<TAB>text": an address that begins with $ is a cell ("$B$2"), anything else names a
' shape. The file is written again after each change.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel

    <ProgId("Excel.Application")>
    Public Class Application
        Private Shared runningApplication As Application
        Private ReadOnly sheet As Worksheet

        Public Sub New()
        End Sub

        Private Sub New(ByVal path As String)
            sheet = New Worksheet(Me, path)
        End Sub

        ''' <summary>
        ''' The Excel that has EXCEL_WORKBOOK open, Nothing when the variable is unset.
        ''' </summary>
        Friend Shared Function Running() As Application
            Dim path As String = Environment.GetEnvironmentVariable("EXCEL_WORKBOOK")
            If String.IsNullOrEmpty(path) Then Return Nothing
            If runningApplication Is Nothing OrElse runningApplication.sheet.Path <> path Then runningApplication = New Application(path)
            Return runningApplication
        End Function

        Public ReadOnly Property Name As String = "Microsoft Excel"
        Public ReadOnly Property CommandBars As New Microsoft.Office.Core.CommandBars

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return sheet
            End Get
        End Property

        ''' <summary>
        ''' The cell or shape selected last.
        ''' </summary>
        Public Property Selection As Object
    End Class

    Public Class Worksheet
        Friend ReadOnly Application As Application
        Friend ReadOnly Path As String
        ''' <summary>
        ''' The file's items in order, by address or shape name.
        ''' </summary>
        Private ReadOnly keys As New List(Of String)
        Private ReadOnly texts As New Dictionary(Of String, String)

        Friend Sub New(ByVal application As Application, ByVal path As String)
            Me.Application = application
            Me.Path = path
            For Each line As String In IO.File.ReadAllLines(path, System.Text.Encoding.UTF8)
                Dim fields() As String = line.Split(CChar(vbTab))
                keys.Add(fields(0))
                texts(fields(0)) = fields(1)
            Next
        End Sub

        ''' <summary>
        ''' An item's text, Nothing for an empty cell; setting it writes the file again.
        ''' </summary>
        Friend Property Text(ByVal key As String) As String
            Get
                Return If(texts.ContainsKey(key), texts(key), Nothing)
            End Get
            Set(ByVal value As String)
                If Not texts.ContainsKey(key) Then keys.Add(key)
                texts(key) = value
                IO.File.WriteAllLines(Path, keys.Select(Function(k) k & vbTab & texts(k)), New System.Text.UTF8Encoding(False))
            End Set
        End Property

        ''' <summary>
        ''' One cell, by an address such as "$B$2" or "B2".
        ''' </summary>
        Public Function Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Dim address As String = CStr(Cell1).Replace("$", "")
            Dim letters As String = New String(address.TakeWhile(AddressOf Char.IsLetter).ToArray())
            Dim column As Integer = letters.ToUpperInvariant().Aggregate(0, Function(n, c) n * 26 + AscW(c) - AscW("A"c) + 1)
            Dim row As Integer = CInt(address.Substring(letters.Length))
            Return New Range(Me, row, column, row, column)
        End Function

        ''' <summary>
        ''' The smallest block of cells that holds every cell of the file; $A$1 when it has none, as
        ''' in Excel.
        ''' </summary>
        Public ReadOnly Property UsedRange As Range
            Get
                Dim cells = keys.Where(Function(k) k.StartsWith("$")).Select(Function(k) Range(k)).ToList()
                If cells.Count = 0 Then Return Range("$A$1")
                Return New Range(Me, cells.Min(Function(c) c.Row), cells.Min(Function(c) c.Column), cells.Max(Function(c) c.Row), cells.Max(Function(c) c.Column))
            End Get
        End Property

        Public ReadOnly Property Shapes As Shapes
            Get
                Return New Shapes(keys.Where(Function(k) Not k.StartsWith("$")).Select(Function(k) New Shape(Me, k)))
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A block of cells; For Each goes through its cells row by row, as Excel's does.
    ''' </summary>
    Public Class Range
        Implements IEnumerable

        Private ReadOnly sheet As Worksheet
        Friend ReadOnly Row, Column, LastRow, LastColumn As Integer

        Friend Sub New(ByVal sheet As Worksheet, ByVal row As Integer, ByVal column As Integer, ByVal lastRow As Integer, ByVal lastColumn As Integer)
            Me.sheet = sheet
            Me.Row = row
            Me.Column = column
            Me.LastRow = lastRow
            Me.LastColumn = lastColumn
        End Sub

        ''' <summary>
        ''' The first cell's absolute address, such as "$B$2".
        ''' </summary>
        Public ReadOnly Property Address As String
            Get
                Dim letters As String = ""
                Dim n As Integer = Column
                While n > 0
                    letters = ChrW(AscW("A"c) + (n - 1) Mod 26) & letters
                    n = (n - 1) \ 26
                End While
                Return "$" & letters & "$" & Row
            End Get
        End Property

        Public Property Value As Object
            Get
                Return sheet.Text(Address)
            End Get
            Set(ByVal value As Object)
                sheet.Text(Address) = CStr(value)
            End Set
        End Property

        Public Sub [Select]()
            sheet.Application.Selection = Me
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim cells As New List(Of Range)
            For r As Integer = Row To LastRow
                For c As Integer = Column To LastColumn
                    cells.Add(New Range(sheet, r, c, r, c))
                Next
            Next
            Return cells.GetEnumerator()
        End Function
    End Class

    Public Class Shapes
        Implements IEnumerable

        Private ReadOnly all As List(Of Shape)

        Friend Sub New(ByVal shapes As IEnumerable(Of Shape))
            all = shapes.ToList()
        End Sub

        ''' <summary>
        ''' The shape of that name.
        ''' </summary>
        Public Function Item(ByVal Index As Object) As Shape
            Return all.First(Function(s) s.Name = CStr(Index))
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return all.GetEnumerator()
        End Function
    End Class

    Public Class Shape
        Private ReadOnly sheet As Worksheet
        Public ReadOnly Name As String

        Friend Sub New(ByVal sheet As Worksheet, ByVal name As String)
            Me.sheet = sheet
            Me.Name = name
        End Sub

        Public ReadOnly Property TextFrame As TextFrame
            Get
                Return New TextFrame(New Characters(sheet, Name))
            End Get
        End Property

        Public Sub [Select]()
            sheet.Application.Selection = Me
        End Sub
    End Class

    Public Class TextFrame
        Private ReadOnly text As Characters

        Friend Sub New(ByVal text As Characters)
            Me.text = text
        End Sub

        ''' <summary>
        ''' The shape's whole text.
        ''' </summary>
        Public Function Characters(Optional ByVal Start As Object = Nothing, Optional ByVal Length As Object = Nothing) As Characters
            Return text
        End Function
    End Class

    Public Class Characters
        Private ReadOnly sheet As Worksheet
        Private ReadOnly name As String

        Friend Sub New(ByVal sheet As Worksheet, ByVal name As String)
            Me.sheet = sheet
            Me.name = name
        End Sub

        Public Property Text As String
            Get
                Return sheet.Text(name)
            End Get
            Set(ByVal value As String)
                sheet.Text(name) = value
            End Set
        End Property
    End Class
End Namespace
