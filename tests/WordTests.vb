''' <summary>
''' Part 003 walks the document of the stand-in Word chunk by chunk. Each test's document keeps
''' an unknown word after the ones it handles, since the walk ends the process after the last.
''' </summary>
Public Class WordTests
    Inherits DocumentTests

    ' "១២ " is skipped (not a letter); "ខ្ញំុទៅខ្ញំុ " holds two unknown words, "ក្សយ" one.
    Private Const Document As String = "១២ ខ្ញំុទៅខ្ញំុ ក្សយ" & vbLf & "សួស្តី ខ្ញំុ" & vbLf

    ''' <summary>
    ''' This part names its form type differently from the default in Ui.Open, and it finds its
    ''' document through the WORD_DOCUMENT variable.
    ''' </summary>
    Public Sub New()
        MyBase.New("WORD_DOCUMENT", Document, "Wordspellchecker", "SelvaLin.khSpellCheck")
    End Sub

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        ' Environment variables are shared by the whole process, so the selection set by one test
        ' must not carry over into later tests.
        Environment.SetEnvironmentVariable("WORD_SELECTION", Nothing)
    End Sub

    Private Function FirstLine() As String
        ' The file on disk shows only what the walk has already written back.
        Return IO.File.ReadAllLines(path)(0)
    End Function

    <Fact> Public Sub StartsOnTheFirstChunkWithAnUnknownWord()
        Assert.Empty(Start())
        Assert.Equal("Northwind Language Group (TALRITEC) - Word Beta version", form.Text)
        ' The first chunk is the text after the skipped digits and their space.
        Assert.Equal("ខ្ញំុទៅខ្ញំុ ", Sentence.Text)
        Assert.Equal("ខ្ញំុ", Sentence.SelectedText)
        Assert.Equal("ខ្ញុំ", Ui.Find(Of TextBox)(form, "tbReplaceWith").Text)
    End Sub

    <Fact> Public Sub ChangeWritesTheCorrectionBackAndGoesOn()
        Start()
        Ui.Click(form, "btnChange")
        Assert.Equal("ខ្ញុំទៅខ្ញំុ ", Sentence.Text)
        ' After the first Change the file is still unchanged, because a chunk is written back only
        ' when it is done.
        Assert.Equal(Document.Split(CChar(vbLf))(0), FirstLine())
        Ui.Click(form, "btnChange")
        Assert.Equal("ក្សយ", Sentence.Text)
        Assert.Equal("១២ ខ្ញុំទៅខ្ញុំ ក្សយ", FirstLine())
    End Sub

    <Fact> Public Sub ChangeAllCorrectsTheChunkAndGoesOn()
        Start()
        Ui.Click(form, "BtnChangeAll")
        Assert.Equal("ក្សយ", Sentence.Text)
        Assert.Equal("១២ ខ្ញុំទៅខ្ញុំ ក្សយ", FirstLine())
    End Sub

    <Fact> Public Sub IgnoreOnceAndIgnoreAllLeaveTheDocument()
        Start()
        Ui.Click(form, "btnIgnoreOnce")
        ' The second unknown word starts at 5 + 2 = 7.
        Assert.Equal(7, Sentence.SelectionStart)
        Ui.Click(form, "btnIgnoreOnce")
        Assert.Equal("ក្សយ", Sentence.Text)
        Ui.Click(form, "btnresume")
        Ui.Click(form, "btnIgnoreAll")
        Assert.Equal("ក្សយ", Sentence.Text)
        Assert.Equal(Document, IO.File.ReadAllText(path))
    End Sub

    <Fact> Public Sub AutoCorrectedTextIsWrittenBackWhenTheChunkIsDone()
        Start()
        Assert.Equal({"Northwind Language Group: Already Finished Autocorrection"}, Ui.Click(form, "BtnAutoCorrect"))
        ' Auto Correct fixes the chunk in the window but stays on it; the next move writes it
        ' back.
        Assert.Equal("ខ្ញុំទៅខ្ញុំ ", Sentence.Text)
        Ui.Click(form, "btnIgnoreOnce")
        Assert.Equal("ក្សយ", Sentence.Text)
        Assert.Equal("១២ ខ្ញុំទៅខ្ញុំ ក្សយ", FirstLine())
    End Sub

    <Fact> Public Sub AWordDeletedAtTheEndOfAParagraphLeadsToTheNextParagraph()
        Start()
        Ui.Click(form, "btnIgnoreAll")
        Sentence.Clear()
        Ui.Click(form, "btnIgnoreOnce")
        ' The deletion is written back, and the walk skips the known word to reach the unknown
        ' word of the second paragraph.
        Assert.Equal("ខ្ញំុ", Sentence.Text)
        Assert.Equal("១២ ខ្ញំុទៅខ្ញំុ ", FirstLine())
    End Sub

    <Fact> Public Sub ResumeStartsAgainFromTheFirstParagraph()
        Start()
        Ui.Click(form, "btnIgnoreAll")
        Assert.Equal("ក្សយ", Sentence.Text)
        Ui.Click(form, "btnresume")
        Assert.Equal("ខ្ញំុទៅខ្ញំុ ", Sentence.Text)
    End Sub

    <Fact> Public Sub WithASelectionOnlyTheSelectedWordsAreChecked()
        ' Characters 16 to 20 are ក្សយ.
        Environment.SetEnvironmentVariable("WORD_SELECTION", "16,20")
        Start()
        Assert.Equal("ក្សយ", Sentence.Text)
        Ui.Find(Of TextBox)(form, "tbReplaceWith").Text = "ខ្មែរ"
        ' With a selection, the chunk holds only the selected words, so changing its one word
        ' completes the check.
        Assert.Equal({"Example Language Lab: The Khmer spelling check is complete."}, Ui.Click(form, "btnChange"))
        Assert.Equal("១២ ខ្ញំុទៅខ្ញំុ ខ្មែរ", FirstLine())
    End Sub

    <Fact> Public Sub WithoutWordTheWindowCloses()
        ' Without the variable, Start reports that no document is open and the window is hidden.
        Environment.SetEnvironmentVariable("WORD_DOCUMENT", Nothing)
        Assert.Equal({"Example Language Lab: Please open Word Application."}, Start())
        Assert.False(form.Visible)
    End Sub
End Class
