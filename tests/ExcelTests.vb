Imports Microsoft.Office.Interop

''' <summary>
''' Part 001 walks the items of the stand-in Excel's sheet. Each test's sheet keeps an unknown word
''' after the ones it handles, since the walk ends the process after the last.
''' </summary>
Public Class ExcelTests
    Inherits DocumentTests

    ' A1 and A3 (all known), A2 (a number) and the blank B3 are skipped; B1 holds two unknown words,
    ' B2 and each text box one.
    Private Const Sheet As String = "$A$1" & vbTab & "ខ្ញុំទៅសាលារៀន" & vbLf & "$B$1" & vbTab & "ខ្ញំុទៅខ្ញំុ" & vbLf &
        "$A$2" & vbTab & "123" & vbLf & "$B$2" & vbTab & "ក្សយ" & vbLf & "$A$3" & vbTab & "ទៅ" & vbLf &
        "TextBox 1" & vbTab & "សួស្តី ខ្ញំុ" & vbLf & "TextBox 2" & vbTab & "ក្សយ" & vbLf

    Public Sub New()
        MyBase.New("EXCEL_WORKBOOK", Sheet, "Excelspellchecker")
    End Sub

    ''' <summary>
    ''' The address of the selected cell or the name of the selected shape.
    ''' </summary>
    Private Function Selected() As String
        Dim selection As Object = CType(GetObject(, "Excel.Application"), Excel.Application).Selection
        Return If(TypeOf selection Is Excel.Shape, selection.Name, selection.Address)
    End Function

    Private Function Item(ByVal key As String) As String
        Return IO.File.ReadAllLines(path).Single(Function(line) line.StartsWith(key & vbTab)).Split(CChar(vbTab))(1)
    End Function

    <Fact> Public Sub StartsOnTheFirstItemWithAnUnknownWordAndSelectsIt()
        Assert.Empty(Start())
        Assert.Equal("Sample Language Lab (SLL) - Excel Beta version", form.Text)
        Assert.Equal("ខ្ញំុទៅខ្ញំុ", Sentence.Text)
        Assert.Equal("ខ្ញំុ", Sentence.SelectedText)
        Assert.Equal("$B$1", Selected())
    End Sub

    <Fact> Public Sub ChangeWritesTheCellBackAndTheNextItemComes()
        Start()
        Ui.Click(form, "btnChange")
        Assert.Equal("ខ្ញំុទៅខ្ញំុ", Item("$B$1"))
        Ui.Click(form, "btnChange")
        Assert.Equal("ខ្ញុំទៅខ្ញុំ", Item("$B$1"))
        Assert.Equal("ក្សយ", Sentence.Text)
        Assert.Equal("$B$2", Selected())
    End Sub

    <Fact> Public Sub ChangeAllAndAutoCorrectCorrectTheWholeItem()
        Start()
        Ui.Click(form, "BtnChangeAll")
        Assert.Equal("ខ្ញុំទៅខ្ញុំ", Item("$B$1"))
        Assert.Equal("$B$2", Selected())
        Ui.Click(form, "btnIgnoreOnce")
        Assert.Equal("TextBox 1", Selected())
        Ui.Click(form, "BtnAutoCorrect")
        Assert.Equal("សួស្តី ខ្ញុំ", Item("TextBox 1"))
        Assert.Equal("TextBox 2", Selected())
    End Sub

    <Fact> Public Sub IgnoringLeavesTheItemsAsTheyWere()
        Start()
        Ui.Click(form, "btnIgnoreOnce")
        Ui.Click(form, "btnIgnoreOnce")
        Assert.Equal("$B$2", Selected())
        Ui.Click(form, "btnIgnoreAll")
        Assert.Equal("TextBox 1", Selected())
        Assert.Equal(Sheet, IO.File.ReadAllText(path))
    End Sub

    <Fact> Public Sub ASheetWithNoUnknownWordClosesTheWindow()
        IO.File.WriteAllText(path, "$A$1" & vbTab & "ខ្ញុំទៅសាលារៀន" & vbLf & "TextBox 1" & vbTab & "សួស្តី" & vbLf)
        Assert.Equal({"Sample Language Lab: The spelling check is complete for the entire sheet."}, Start())
        Assert.False(form.Visible)
    End Sub
End Class
