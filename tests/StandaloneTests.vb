''' <summary>
''' Part 004, the standalone checker, through its own window.
''' </summary>
Public Class StandaloneTests
    Implements IDisposable

    ' ខ្ញំុ has its vowel and sign out of order: unknown, with ខ្ញុំ as its suggestion.
    Private Const Wrong As String = "ខ្ញំុ"
    Private Const Right As String = "ខ្ញុំ"
    ''' <summary>
    ''' Each test gets its own window, because the test framework builds a new instance of this
    ''' class per test; Dispose releases it afterwards.
    ''' </summary>
    Private ReadOnly form As Form
    ''' <summary>
    ''' Ui.Open fills this through its ByRef argument with the message boxes that the window's Load
    ''' handler opened.
    ''' </summary>
    Private ReadOnly boxes As List(Of String)

    Public Sub New()
        ' Showing the form runs its Load handler, so any box it opens is answered here rather than
        ' blocking the test.
        form = Ui.Open("Standalonespellchecker", boxes)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    Private ReadOnly Property Sentence As RichTextBox
        Get
            ' The control is looked up again on every read, searching all nested controls by name.
            Return Ui.Find(Of RichTextBox)(form, "rtbSentence")
        End Get
    End Property

    Private ReadOnly Property ReplaceWith As TextBox
        Get
            Return Ui.Find(Of TextBox)(form, "tbReplaceWith")
        End Get
    End Property

    ''' <summary>
    ''' Returns the message boxes that Detect Error opened, so a test can check that checking text
    ''' opened none.
    ''' </summary>
    Private Function Detect(ByVal text As String) As List(Of String)
        Sentence.Text = text
        Return Ui.Click(form, "btnDetectError")
    End Function

    <Fact> Public Sub StartsWithItsTitle()
        ' No box during Load means the default dictionary loaded without a complaint.
        Assert.Equal("Wordsmith Lab (TALRITEC) - Standalone Beta version", form.Text)
        Assert.Empty(boxes)
    End Sub

    <Fact> Public Sub DetectErrorDrawsUnknownWordsRedAndSuggests()
        ' The sentence is expected back unchanged, with the first unknown word selected and its
        ' first suggestion already in Replace With.
        Detect(Wrong & "ទៅសាលារៀន 2024")
        Assert.Equal(Wrong & "ទៅសាលារៀន 2024", Sentence.Text)
        Assert.Equal(Wrong, Sentence.SelectedText)
        Assert.Equal(Right, ReplaceWith.Text)
        Assert.Equal({Right}, Ui.Find(Of ListBox)(form, "suggestedList").Items.Cast(Of String)())
        ' ខ្ញំុ, ទៅ, សាលារៀន, the space and 2024.
        Assert.Equal("ចំនួនពាក្្យ : 5 ពាក្យ", Ui.Find(Of Label)(form, "lbl").Text)
    End Sub

    <Fact> Public Sub ChangeReplacesTheWordAndMovesOn()
        Detect(Wrong & "ទៅ" & Wrong)
        Ui.Click(form, "btnChange")
        Assert.Equal(Right & "ទៅ" & Wrong, Sentence.Text)
        ' Both spellings are five characters, so the replacement shifts nothing: the second
        ' unknown word starts at 5 + 2 (for ទៅ) = 7.
        Assert.Equal(7, Sentence.SelectionStart)
        Assert.Equal(Wrong, Sentence.SelectedText)
    End Sub

    <Fact> Public Sub ChangeAllReplacesEveryMatch()
        ' Once every match is replaced, no unknown word is left, so the window reports that
        ' checking is finished.
        Detect(Wrong & "ទៅ" & Wrong & "ទៅ")
        Dim shown = Ui.Click(form, "BtnChangeAll")
        Assert.Equal(Right & "ទៅ" & Right & "ទៅ", Sentence.Text)
        Assert.Equal({"Wordsmith Lab: Already Finished Checking"}, shown)
    End Sub

    <Fact> Public Sub ChangeAllAfterChangeLeavesTheChangedWordWhole()
        ' គុត's first suggestion, គាត់, is one character longer.
        Detect("គុតទៅ គុតមក")
        Ui.Click(form, "btnChange")
        ' Change All runs after Change has lengthened the text by one character, so its positions
        ' must follow the new text or it would cut into the word that Change wrote.
        Ui.Click(form, "BtnChangeAll")
        Assert.Equal("គាត់ទៅ គាត់មក", Sentence.Text)
    End Sub

    <Fact> Public Sub IgnoreOnceLeavesTheWordAndMovesOn()
        Detect(Wrong & "ទៅ" & Wrong)
        Ui.Click(form, "btnIgnoreOnce")
        Assert.Equal(Wrong & "ទៅ" & Wrong, Sentence.Text)
        ' Ignore Once moves the selection to the next match at 7 without touching the text.
        Assert.Equal(7, Sentence.SelectionStart)
        Assert.Equal(Wrong, Sentence.SelectedText)
    End Sub

    <Fact> Public Sub IgnoreAllPassesEveryMatch()
        Detect(Wrong & "ទៅ" & Wrong & "ទៅ")
        Dim shown = Ui.Click(form, "btnIgnoreAll")
        Assert.Equal(Wrong & "ទៅ" & Wrong & "ទៅ", Sentence.Text)
        Assert.Equal({"Wordsmith Lab: Already Finished Checking"}, shown)
    End Sub

    <Fact> Public Sub AutoCorrectTakesEachFirstSuggestion()
        Detect(Wrong & " កុំព្យូទ័រ " & Wrong & " ក្សយ")
        Dim shown = Ui.Click(form, "BtnAutoCorrect")
        ' ក្សយ has no suggestion and stays.
        Assert.Equal(Right & " កុំព្យូទ័រ " & Right & " ក្សយ", Sentence.Text)
        Assert.Equal({"Wordsmith Lab: Already Finished Autocorrection"}, shown)
    End Sub

    <Fact> Public Sub AutoCorrectPassesIgnoredWordsAndEndsTheReview()
        ' After Ignore All, Auto Correct must still fix គុត but pass both ignored words; after
        ' that the review is over, so Change only reports that checking is finished and edits
        ' nothing.
        Detect(Wrong & " គុត " & Wrong)
        Ui.Click(form, "btnIgnoreAll")
        Ui.Click(form, "BtnAutoCorrect")
        Assert.Equal(Wrong & " គាត់ " & Wrong, Sentence.Text)
        Assert.Equal({"Wordsmith Lab: Already Finished Checking"}, Ui.Click(form, "btnChange"))
        Assert.Equal(Wrong & " គាត់ " & Wrong, Sentence.Text)
    End Sub

    <Fact> Public Sub PickingASuggestionFillsReplaceWith()
        Detect(Wrong)
        ' Clearing Replace With first shows that the list's own selection refills it, not the
        ' earlier Detect Error.
        ReplaceWith.Clear()
        Ui.Find(Of ListBox)(form, "suggestedList").SelectedIndex = 0
        Assert.Equal(Right, ReplaceWith.Text)
    End Sub

    <Fact> Public Sub OkAndCancelCloseTheWindow()
        Ui.Click(form, "BtnOk")
        Assert.False(form.Visible)
        ' A second window is needed because the first is already closed; this test disposes it
        ' itself, since Dispose only releases the field's form.
        Dim other = Ui.Open("Standalonespellchecker")
        Ui.Click(other, "btnCancel")
        Assert.False(other.Visible)
        other.Dispose()
    End Sub

    <Fact> Public Sub ButtonsBeforeDetectErrorAskForIt()
        ' Each of these buttons only shows the prompt while nothing has been detected, and opens
        ' no other box.
        For Each name In {"btnIgnoreOnce", "btnIgnoreAll", "btnChange", "BtnChangeAll", "BtnAutoCorrect"}
            Assert.Equal({"Wordsmith Lab: Please select Detect Error first"}, Ui.Click(form, name))
        Next
    End Sub

    <Fact> Public Sub TheRadioButtonsPickTheDictionary()
        ' កុំព្យូទ័រ is among the words that ChAndRoyal adds to Chuon Nath.
        Ui.Find(Of RadioButton)(form, "radioChounnat").Checked = True
        Detect("កុំព្យូទ័រ")
        ' With that dictionary the word is split, and only the part after កុំ is unknown.
        Assert.Equal("ព្យូទ័រ", Sentence.SelectedText)
        Ui.Find(Of RadioButton)(form, "radioTALRITEC").Checked = True
        Detect("កុំព្យូទ័រ")
        Assert.Equal("", Sentence.SelectedText)
        ' A check that finds no unknown word leaves the window as if nothing were detected, so
        ' Ignore Once asks for Detect Error again.
        Assert.Equal({"Wordsmith Lab: Please select Detect Error first"}, Ui.Click(form, "btnIgnoreOnce"))
    End Sub
End Class
