Imports Microsoft.Office.Interop
Imports PLCErrorWordDetector

''' <summary>
''' The cells and shapes of the active Excel sheet that hold unknown Khmer words, and the way
''' back into them.
''' </summary>
Public Module DataModule
    Private excelApplication As Excel.Application
    Private items As Collection

    ''' <summary>
    ''' Takes the running Excel and collects, in sheet order, each cell of the used range and then
    ''' each shape whose text holds at least one unknown word under the dictionary that DictState
    ''' picks, as WordAdd(text, address): a cell by its address ("$B$2"), a shape by its name.
    ''' </summary>
    Public Function getDataFromExcel(ByVal detector As ErrorWordDetector, ByVal DictState As Boolean) As Collection
        excelApplication = GetObject(, "Excel.Application")
        items = New Collection
        Dim dictionary As KhDictionary = If(DictState, KhDictionary.ChAndRoyal, KhDictionary.Chounnat)
        For Each cell As Excel.Range In getSheet().UsedRange
            Dim text As String = CStr(cell.Value)
            If text <> "" AndAlso HasUnknownWord(detector, text, dictionary) Then items.Add(New WordAdd(text, cell.Address))
        Next
        For Each shape As Excel.Shape In getSheet().Shapes
            Dim text As String = shape.TextFrame.Characters.Text
            If HasUnknownWord(detector, text, dictionary) Then items.Add(New WordAdd(text, shape.Name))
        Next
        Return items
    End Function

    Private Function HasUnknownWord(ByVal detector As ErrorWordDetector, ByVal text As String, ByVal dictionary As KhDictionary) As Boolean
        Return detector.getBestSegmentations(text, dictionary).Cast(Of SegWord)().Any(Function(word) Not word.state)
    End Function

    ''' <summary>
    ''' The items that the last getDataFromExcel collected.
    ''' </summary>
    Public Function getArrayofString() As Collection
        Return items
    End Function

    Public Function getSheet() As Excel.Worksheet
        Return excelApplication.ActiveSheet
    End Function

    ''' <summary>
    ''' Writes the text into the shape of that name, or into the cell at that address.
    ''' </summary>
    Public Sub writeToExcel(ByVal text As String, ByVal address As String, ByVal isShape As Boolean)
        If isShape Then
            getSheet().Shapes.Item(address).TextFrame.Characters.Text = text
        Else
            getSheet().Range(address).Value = text
        End If
    End Sub
End Module
