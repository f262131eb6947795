Imports Microsoft.Office.Interop
Imports PLCErrorWordDetector

''' <summary>
''' The shapes and table cells of the active presentation that hold unknown Khmer words, and the
''' way back into them.
''' </summary>
Public Module DataModule
    Private items As Collection
    ''' <summary>
    ''' How many items writeToPP has written back; they are written back in order.
    ''' </summary>
    Private written As Integer

    ''' <summary>
    ''' Takes the running PowerPoint and collects, slide by slide, the text of each shape and of
    ''' each table cell that holds at least one unknown word under the dictionary that DictState
    ''' picks, as WordAdd(text, shape name, shape, slide, ..., row, column, hasTable).
    ''' </summary>
    Public Function getDataFromPP(ByVal detector As ErrorWordDetector, ByVal DictState As Boolean) As Collection
        Dim application As PowerPoint.Application = GetObject(, "PowerPoint.Application")
        Dim dictionary As KhDictionary = If(DictState, KhDictionary.ChAndRoyal, KhDictionary.Chounnat)
        items = New Collection
        written = 0
        For Each slide As PowerPoint.Slide In application.ActivePresentation.Slides
            For Each shape As PowerPoint.Shape In slide.Shapes
                If shape.HasTextFrame Then
                    Dim text As String = shape.TextFrame.TextRange.Text
                    If HasUnknownWord(detector, text, dictionary) Then items.Add(New WordAdd(text, shape.Name, shape, slide))
                End If
                If shape.HasTable Then
                    For row As Integer = 1 To shape.Table.Rows.Count
                        For column As Integer = 1 To shape.Table.Columns.Count
                            Dim text As String = shape.Table.Cell(row, column).Shape.TextFrame.TextRange.Text
                            If HasUnknownWord(detector, text, dictionary) Then
                                items.Add(New WordAdd(text, shape.Name, shape, slide, indexofrow:=row, indexofcolumn:=column, hasTable:=True))
                            End If
                        Next
                    Next
                End If
            Next
        Next
        Return items
    End Function

    Private Function HasUnknownWord(ByVal detector As ErrorWordDetector, ByVal text As String, ByVal dictionary As KhDictionary) As Boolean
        Return detector.getBestSegmentations(text, dictionary).Cast(Of SegWord)().Any(Function(word) Not word.state)
    End Function

    ''' <summary>
    ''' The items that the last getDataFromPP collected.
    ''' </summary>
    Public Function getArrayofString() As Collection
        Return items
    End Function

    ''' <summary>
    ''' Writes the text into the shape or table cell of the item being checked, the first one not
    ''' written back yet: several items may share one name.
    ''' </summary>
    Public Sub writeToPP(ByVal text As String, ByVal address As String, ByVal flag As Boolean)
        written += 1
        Dim item As WordAdd = items(written)
        If item.pHasTable Then
            item.pShape.Table.Cell(item.pIndexofRow, item.pIndexofColumn).Shape.TextFrame.TextRange.Text = text
        Else
            item.pShape.TextFrame.TextRange.Text = text
        End If
    End Sub
End Module
