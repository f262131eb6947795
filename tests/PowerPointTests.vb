' Runs the PowerPointspellchecker part through DocumentTests.Start on a temporary presentation
' file named by POWERPOINT_PRESENTATION. The tests click its buttons through Ui, then read the
' file back to see which lines the part wrote. Selected reaches the stub's Application through
' GetObject to read which slide and shape the part selected last. Changed compares the file with
' Lines, the text every test begins from unless it writes its own.
Imports Microsoft.Office.Interop

''' <summary>
''' Part 005 walks the shapes and table cells of the stand-in PowerPoint's presentation. Each
''' test's presentation keeps an unknown word after the ones it handles, since the walk ends the
''' process after the last.
''' </summary>
Public Class PowerPointTests
    Inherits DocumentTests

    ' Slide 1's title is all known; its text box holds two unknown words, its table two cells with
    ' one each. Slide 2's title and text box, which share slide 1's names, hold one each.
    Private Shared ReadOnly Lines() As String = {"1" & vbTab & "Title 1" & vbTab & "ខ្ញុំទៅសាលារៀន",
        "1" & vbTab & "TextBox 2" & vbTab & "ខ្ញំុទៅខ្ញំុ",
        "1" & vbTab & "Table 3" & vbTab & "1" & vbTab & "1" & vbTab & "ក្សយ",
        "1" & vbTab & "Table 3" & vbTab & "1" & vbTab & "2" & vbTab & "សួស្តី",
        "1" & vbTab & "Table 3" & vbTab & "2" & vbTab & "1" & vbTab & "១២",
        "1" & vbTab & "Table 3" & vbTab & "2" & vbTab & "2" & vbTab & "ខ្ញំុ",
        "2" & vbTab & "Title 1" & vbTab & "ក្សយ",
        "2" & vbTab & "TextBox 2" & vbTab & "សួស្តី ខ្ញំុ"}

    Public Sub New()
        MyBase.New("POWERPOINT_PRESENTATION", String.Join(vbLf, Lines) & vbLf, "PowerPointspellchecker")
    End Sub

    ''' <summary>
    ''' The selected slide's number and shape's name, as "2 Title 1".
    ''' </summary>
    Private Function Selected() As String
        ' RunningObjectTable's GetObject calls Running, which keeps the same Application while the
        ' path is unchanged, so this is the instance the part selected through.
        Dim application = CType(GetObject(, "PowerPoint.Application"), PowerPoint.Application)
        Return application.SelectedSlide.SlideIndex & " " & application.SelectedShape.Name
    End Function

    Private Function Changed() As String()
        ' Except works as a set difference: an untouched file gives an empty array, and an edited
        ' line shows only in its new form, in file order.
        Return IO.File.ReadAllLines(path).Except(Lines).ToArray()
    End Function

    <Fact> Public Sub StartsOnTheFirstItemWithAnUnknownWordAndSelectsIt()
        Assert.Empty(Start())
        Assert.Equal("Contoso Language Lab (CLL) - PowerPoint Beta version", form.Text)
        Assert.Equal("ខ្ញំុទៅខ្ញំុ", Sentence.Text)
        Assert.Equal("ខ្ញំុ", Sentence.SelectedText)
        Assert.Equal("1 TextBox 2", Selected())
    End Sub

    <Fact> Public Sub ChangeWritesTheShapeBackAndTheNextItemComes()
        Start()
        Ui.Click(form, "btnChange")
        ' One of TextBox 2's two unknown words is changed, yet the file is still as it was; only
        ' the second Change writes the shape back.
        Assert.Empty(Changed())
        Ui.Click(form, "btnChange")
        Assert.Equal({"1" & vbTab & "TextBox 2" & vbTab & "ខ្ញុំទៅខ្ញុំ"}, Changed())
        Assert.Equal("ក្សយ", Sentence.Text)
        ' Cell (1,1) is next; the stub's Cell wraps it in a Shape whose Name is the table's, so
        ' the selection reads "Table 3".
        Assert.Equal("1 Table 3", Selected())
    End Sub

    <Fact> Public Sub EachCorrectionGoesBackToItsOwnCellOrShape()
        Start()
        Ui.Click(form, "BtnChangeAll")
        ' The typed word replaces the suggestion for ក្សយ in cell (1,1); AutoCorrect then handles
        ' cell (2,2), since (1,2) is known and (2,1) is a number.
        Ui.Find(Of TextBox)(form, "tbReplaceWith").Text = "ខ្មែរ"
        Ui.Click(form, "btnChange")
        Ui.Click(form, "BtnAutoCorrect")
        Assert.Equal("2 Title 1", Selected())
        Ui.Find(Of TextBox)(form, "tbReplaceWith").Text = "ខ្មែរ"
        Ui.Click(form, "btnChange")
        Assert.Equal({"1" & vbTab & "TextBox 2" & vbTab & "ខ្ញុំទៅខ្ញុំ",
                      "1" & vbTab & "Table 3" & vbTab & "1" & vbTab & "1" & vbTab & "ខ្មែរ",
                      "1" & vbTab & "Table 3" & vbTab & "2" & vbTab & "2" & vbTab & "ខ្ញុំ",
                      "2" & vbTab & "Title 1" & vbTab & "ខ្មែរ"}, Changed())
        ' Slide 2's title and text box share slide 1's names, yet each correction lands on its own
        ' slide's line, and slide 2's text box is left as the last unknown item.
        Assert.Equal("2 TextBox 2", Selected())
    End Sub

    <Fact> Public Sub IgnoringLeavesTheItemsAsTheyWere()
        Start()
        Ui.Click(form, "btnIgnoreOnce")
        Ui.Click(form, "btnIgnoreOnce")
        ' The two IgnoreOnce clicks pass both words of TextBox 2, so cell (1,1) comes next.
        Assert.Equal("ក្សយ", Sentence.Text)
        Ui.Click(form, "btnIgnoreAll")
        ' Cells (1,2) and (2,1) hold a known word and a number, so the next item is cell (2,2).
        Assert.Equal("ខ្ញំុ", Sentence.Text)
        Assert.Empty(Changed())
    End Sub

    <Fact> Public Sub ChangeAllAndAutoCorrectKeepTheEarlierChoices()
        ' Slide 2's title, Lines(6) with ក្សយ, stays as the unknown word that keeps the walk from
        ' ending; in the expected result every គុត becomes គាត់ while both ignored ខ្ញំុ on slide
        ' 2 stay.
        IO.File.WriteAllLines(path, {"1" & vbTab & "TextBox 2" & vbTab & "គុតទៅ គុតមក", "2" & vbTab & "TextBox 2" & vbTab & "ខ្ញំុ គុត ខ្ញំុ", Lines(6)})
        Start()
        Ui.Click(form, "btnChange")
        Ui.Click(form, "BtnChangeAll")
        Ui.Click(form, "btnIgnoreAll")
        Ui.Click(form, "BtnAutoCorrect")
        Assert.Equal({"1" & vbTab & "TextBox 2" & vbTab & "គាត់ទៅ គាត់មក", "2" & vbTab & "TextBox 2" & vbTab & "ខ្ញំុ គាត់ ខ្ញំុ", Lines(6)}, IO.File.ReadAllLines(path))
    End Sub

    <Fact> Public Sub APresentationWithNoUnknownWordClosesTheWindow()
        ' Only slide 1's title, which is all known, so the start finds no item, shows the
        ' completion box and hides the window.
        IO.File.WriteAllLines(path, Lines.Take(1))
        Assert.Equal({"Contoso Language Lab: The spelling check is completed for the entire presentation."}, Start())
        Assert.False(form.Visible)
    End Sub
End Class
