Imports TALRITECSearchEngine
Imports TALRITECErrorWordDetector

Public Class khSpellCheck
    Private DELIMITER As String = "    " & vbCrLf

    ''' <summary>
    ''' Segmenter and dictionary access that every handler shares. It is created only in the Load
    ''' handler, so nothing that uses it may run before the form has loaded.
    ''' </summary>
    Private khmerworddetector As ErrorWordDetector

    ''' <summary>
    ''' One entry for each unknown word from the last Detect Error run, in text order. Each entry
    ''' holds the segment and the character offset where that segment was inserted into rtbSentence.
    ''' moveStartPosition shifts the offsets whenever an earlier replacement changes the text
    ''' length.
    ''' </summary>
    Private falsewords() As wordRange
    ''' <summary>
    ''' Segmentation cache that segmentView reads. Detect Error fills it and then sets it back to
    ''' Nothing.
    ''' </summary>
    Private result As Collection

    ''' <summary>
    ''' Position in falsewords of the word now under review. Entries before it have been handled,
    ''' and viewSuggestions moves it past any entries already marked as checked.
    ''' </summary>
    Private index As Integer
    Private finishedParagraph As Boolean = False

    ''' <summary>
    ''' Windows Forms needs its UI thread to run in a single-threaded apartment for the clipboard,
    ''' drag-and-drop and common dialogs.
    ''' </summary>
    <STAThread()> _
    Shared Sub Main()
        System.Windows.Forms.Application.Run(New khSpellCheck)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        System.Windows.Forms.Application.EnableVisualStyles()
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Segments only when the cache is empty. Otherwise it returns the cached collection whatever
    ''' text is passed in. The TALRITEC radio selects the chAndRoyal dictionary; any other choice
    ''' selects chounnat.
    ''' </summary>
    Public Function segmentView(ByVal text As String) As Collection
        Try
            If result Is Nothing Then
                If radioTALRITEC.Checked Then
                    result = Me.khmerworddetector.getBestSegmentations(text, KhDictionary.chAndRoyal, SegmentationAlgorithm.ONE_BEST)
                Else
                    result = Me.khmerworddetector.getBestSegmentations(text, KhDictionary.chounnat, SegmentationAlgorithm.ONE_BEST)
                End If
            End If

            Return result
        Catch ex As Exception
            ' If segmentation throws, the message box is shown and the function falls through to
            ' return Nothing.
            MsgBox(ex.Message + vbCrLf + "Exception Source : " + ex.Source, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Wordsmith Lab")
        End Try
    End Function

    ''' <summary>
    ''' Segments the whole box, rebuilds the text with colors, records every unknown word with its
    ''' offset, and then opens the first one for review. All later buttons depend on the falsewords
    ''' and index state set here.
    ''' </summary>
    Private Sub btnDetectError_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetectError.Click
        Try

            ' Clears the previous run so that no stale offsets or suggestions outlive the text
            ' they described.
            falsewords = Nothing
            Me.finishedParagraph = False
            Me.suggestedList.Items.Clear()
            Me.tbReplaceWith.Clear()

            If radioTALRITEC.Checked Then
                result = Me.khmerworddetector.getBestSegmentations(rtbSentence.Text, KhDictionary.chAndRoyal, SegmentationAlgorithm.ONE_BEST)
            Else
                result = Me.khmerworddetector.getBestSegmentations(rtbSentence.Text, KhDictionary.chounnat, SegmentationAlgorithm.ONE_BEST)
            End If

            ' The text is rebuilt segment by segment. Assigning SelectedText at the caret of an
            ' empty box appends the segment in the SelectionColor set just before it.
            Me.rtbSentence.Clear()

            Dim i As Integer = 0
            Dim j As Integer = 0

            For Each word As SegWord In result
                If word.state = False Then

                    ' Grows the array by one and keeps the earlier entries, so it stays Nothing
                    ' when every word is known.
                    ReDim Preserve falsewords(j)

                    Me.rtbSentence.SelectionColor = System.Drawing.Color.Red

                    ' The caret offset is read before the insert, so it is the word's first
                    ' character. For example, after segments of lengths 3 and 5 the next word
                    ' starts at 8.
                    falsewords(j).startRange = Me.rtbSentence.SelectionStart
                    falsewords(j).word = word
                    j = j + 1

                    Me.rtbSentence.SelectedText = word.Word

                Else

                    i = i + 1

                    ' StrComp treats Nothing as an empty string, so known words with an empty or
                    ' missing tag are drawn in black, and tagged words in gray.
                    If StrComp(word.tag, Nothing) = 0 Then
                        Me.rtbSentence.SelectionColor = System.Drawing.Color.Black
                    Else
                        Me.rtbSentence.SelectionColor = System.Drawing.Color.Gray
                    End If

                    Me.rtbSentence.SelectedText = word.Word


                End If
            Next

            If Not result Is Nothing Then
                lbl.Text = "ចំនួនពាក្្យ : " + CStr(result.Count) + " ពាក្យ"
            Else
                lbl.Text = "ចំនួនពាក្្យ : 0 ពាក្យ"
            End If

            ' Review restarts at the first unknown word. The literal 0 is passed to
            ' viewSuggestions, so its skipping does not touch this field, and in a fresh run no
            ' entry is checked yet.
            index = 0

            ' Emptying the cache makes the next segmentView call segment again instead of
            ' returning this run's result.
            result = Nothing
            viewSuggestions(0, falsewords)

        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + "Exception Source : " + ex.Source, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Wordsmith Lab")
        End Try
    End Sub

    ''' <summary>
    ''' Ignore Once leaves the text alone. It marks the current entry and lets viewSuggestions
    ''' select the next unchecked one, and that call also updates the index field because index is
    ''' passed ByRef.
    ''' </summary>
    Private Sub btnIgnoreOnce_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIgnoreOnce.Click
        'Continue with the next false word in the text, get the next false word in the words array and display in in textbox.
        Try
            If falsewords Is Nothing = False Then 'Check if the word array is empty
                If index < falsewords.Length Then 'Whether we have reached the end of the array
                    'If we have more words we need to access, then access them

                    falsewords(index).word.state = True 'Mark this one as checked
                    index = index + 1 'Increment to the next word

                    viewSuggestions(index, falsewords) 'Get some suggestions for it

                Else
                    MsgBox("Already Finished Checking", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Wordsmith Lab")
                    finishedParagraph = True
                End If
            Else
                MsgBox("Please select Detect Error first", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Wordsmith Lab")
            End If

        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + "Exception Source : " + ex.Source, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Wordsmith Lab")
        End Try
    End Sub

    Private Sub btnIgnoreAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIgnoreAll.Click
        'Ignore all selected words to be highlighted in the paragraph
        'This should only work until the end  of the paragraph. Do not do any other paragraphs
        Try
            If falsewords Is Nothing = False Then
                ' The word to ignore comes from the current selection, which viewSuggestions set
                ' to the flagged word. Trimming removes surrounding whitespace before the exact
                ' comparison.
                Dim tempword As String = rtbSentence.SelectedText.Trim()
                ' With index at 0 the loop would start at -1, so forcing 1 makes it start at 0. In
                ' all other cases the loop starts one entry before index.
                If index = 0 Then
                    index = 1
                End If
                For i As Integer = index - 1 To falsewords.Length - 1
                    If StrComp(falsewords(i).word.Word, tempword) = 0 Then
                        ' Each match is selected in turn so that the highlight moves through the
                        ' text. Its color is left as it was.
                        rtbSentence.SelectionStart = falsewords(i).startRange
                        rtbSentence.SelectionLength = falsewords(i).word.Word.Length
                        rtbSentence.Select()

                        falsewords(i).word.state = True
                        ' index advances only when the match sits exactly at it. Matches further
                        ' on stay marked and are skipped later by viewSuggestions.
                        If index = i Then
                            index = index + 1
                        End If
                    End If
                Next
                If index < falsewords.Length Then
                    viewSuggestions(index, falsewords)
                Else
                    MsgBox("Already Finished Checking", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Wordsmith Lab")
                    Me.finishedParagraph = True
                End If
            Else
                MsgBox("Please select Detect Error first", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Wordsmith Lab")
            End If
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + "Exception Source : " + ex.Source, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Wordsmith Lab")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces every remaining unknown word not yet checked, from index to the end, with its first
    ''' suggestion and colors it blue. Words with no suggestions keep their text and color.
    ''' </summary>
    Private Sub BtnAutoCorrect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAutoCorrect.Click
        Try
            If falsewords Is Nothing = False Then
                Dim suggestions() As KhmerWord
                'Change all words in the Paragraph
                For i As Integer = index To falsewords.Length - 1 'Cover all remaining words
                    ' The radio test here is the reverse of the one in Detect Error, but with two
                    ' radios both tests resolve to the same dictionary.
                    If radioChounnat.Checked Then
                        suggestions = getSuggestions(falsewords(i), KhDictionary.chounnat)
                    Else
                        suggestions = getSuggestions(falsewords(i), KhDictionary.chAndRoyal)
                    End If

                    If Not suggestions Is Nothing AndAlso falsewords(i).word.state = False Then
                        rtbSentence.SelectionStart = falsewords(i).startRange
                        rtbSentence.SelectionLength = falsewords(i).word.Word.Length
                        rtbSentence.Select()

                        'Automatically correcting (replacing with the first word in the suggestions array)

                        rtbSentence.SelectionColor = System.Drawing.Color.Blue

                        ' The later offsets must be shifted before the text changes, because the
                        ' difference is taken from the still-selected old word. For example,
                        ' replacing a 4-character word with a 6-character suggestion adds 2 to
                        ' every following startRange.
                        If suggestions(0).word.Length <> rtbSentence.SelectedText.Length Then
                            moveStartPosition(i + 1, falsewords, suggestions(0).word.Length - rtbSentence.SelectedText.Length)
                        End If

                        rtbSentence.SelectedText = suggestions(0).word
                    End If
                Next
                ' index moves past the last entry, so the other buttons report the review finished.
                index = falsewords.Length
                MsgBox("Already Finished Autocorrection", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Wordsmith Lab")
                Me.finishedParagraph = True
            Else
                MsgBox("Please select Detect Error first", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Wordsmith Lab")
            End If
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + "Exception Source : " + ex.Source, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Wordsmith Lab")
        End Try
    End Sub

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies a single chosen suggestion into the replacement box, which Change and Change All then
    ''' read. Any other selection count empties the box.
    ''' </summary>
    Private Sub suggestedList_Selected(ByVal sender As Object, ByVal e As System.EventArgs) Handles suggestedList.SelectedIndexChanged
        Try
            If suggestedList.SelectedItems.Count = 1 Then
                Me.tbReplaceWith.Text = CStr(Me.suggestedList.SelectedItems(0))
            Else
                Me.tbReplaceWith.Clear()
            End If
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + "Exception Source : " + ex.Source, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Wordsmith Lab")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the current selection, which should still be the flagged word that viewSuggestions
    ''' selected, and then moves to the next unchecked entry.
    ''' </summary>
    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click
        Try
            If falsewords Is Nothing = False Then
                If index < falsewords.Length Then
                    ' A Visual Basic local Integer starts at 0, so an empty replacement box leaves
                    ' diff at 0 and shifts nothing.
                    Dim diff As Integer
                    If tbReplaceWith.Text <> "" Then
                        ' Measured before the replacement. For example, a 3-character replacement
                        ' over a 5-character word gives -2.
                        diff = Me.tbReplaceWith.TextLength - Me.rtbSentence.SelectedText.Length
                        rtbSentence.SelectionColor = System.Drawing.Color.Blue
                        rtbSentence.SelectedText = tbReplaceWith.Text
                    End If

                    falsewords(index).word.state = True
                    index = index + 1

                    ' index has already been incremented, so only the entries after the replaced
                    ' word are shifted. The replaced entry keeps its own start.
                    If diff <> 0 Then moveStartPosition(index, falsewords, diff)

                    Me.tbReplaceWith.Text = ""

                    viewSuggestions(index, falsewords)
                Else
                    MsgBox("Already Finished Checking", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Wordsmith Lab")
                    Me.finishedParagraph = True
                End If
            Else
                MsgBox("Please select Detect Error first", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Wordsmith Lab")
            End If
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + "Exception Source : " + ex.Source, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Wordsmith Lab")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the selected word and every later matching entry, starting at index, with the
    ''' replacement text. Each entry's stored word becomes the new text.
    ''' </summary>
    Private Sub BtnChangeAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChangeAll.Click
        'Change all selected words to be highlighted in the paragraph
        'This should only work until the end  of the paragraph. Do not do any other paragraphs
        Try
            If falsewords Is Nothing = False Then
                Dim selectedword As String = rtbSentence.SelectedText.Trim()
                If tbReplaceWith.Text <> "" Then
                    ' Computed once from the current selection and applied after each match.
                    Dim diff As Integer = Me.tbReplaceWith.TextLength - Me.rtbSentence.SelectedText.Length
                    For i As Integer = index To falsewords.Length - 1
                        If StrComp(falsewords(i).word.Word, selectedword) = 0 Then
                            rtbSentence.SelectionStart = falsewords(i).startRange
                            rtbSentence.SelectionLength = falsewords(i).word.Word.Length
                            rtbSentence.Select()

                            rtbSentence.SelectionColor = System.Drawing.Color.Blue
                            rtbSentence.SelectedText = tbReplaceWith.Text

                            'Mark this one as checked
                            falsewords(i).word.Word = tbReplaceWith.Text
                            falsewords(i).word.state = True

                            ' Shifting right after each replacement means the next match's
                            ' startRange is already corrected by the time it is selected.
                            If diff <> 0 Then moveStartPosition(i + 1, falsewords, diff)
                            If index = i Then
                                index = index + 1
                            End If
                        End If
                    Next
                Else
                    ' With an empty replacement box the current entry is skipped without being
                    ' marked as checked.
                    index = index + 1
                End If

                tbReplaceWith.Text = ""

                If index < falsewords.Length Then
                    viewSuggestions(index, falsewords)
                Else
                    MsgBox("Already Finished Checking", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Wordsmith Lab")
                    Me.finishedParagraph = True
                End If
            Else
                MsgBox("Please select Detect Error first", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Wordsmith Lab")
            End If
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + "Exception Source : " + ex.Source, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Wordsmith Lab")
        End Try
    End Sub

    ''' <summary>
    ''' Skips entries already marked checked, selects the next unchecked word in rtbSentence, and
    ''' fills the suggestion list and replacement box from the chosen dictionary. Change and Change
    ''' All later act on that selection. index is ByRef, so passing the form's index field advances
    ''' it as well.
    ''' </summary>
    Private Function viewSuggestions(ByRef index As Integer, ByVal falsewords() As wordRange) As Boolean
        Try
            If Not falsewords Is Nothing Then
                ' A negative index or one past the end returns False and touches nothing.
                If index < falsewords.Length AndAlso index >= 0 Then

                    While (index < falsewords.Length AndAlso falsewords(index).word.state = True)
                        index = index + 1
                    End While

                    ' When every remaining entry was already checked, nothing is selected, but the
                    ' function still returns True.
                    If index < falsewords.Length Then ' Check that he have still words not checked yet
                        rtbSentence.SelectionStart = falsewords(index).startRange
                        rtbSentence.SelectionLength = falsewords(index).word.Word.Length
                        rtbSentence.Select()

                        suggestedList.Items.Clear()
                        Dim words() As KhmerWord
                        If radioChounnat.Checked Then
                            words = getSuggestions(falsewords(index), KhDictionary.chounnat)
                        Else
                            words = getSuggestions(falsewords(index), KhDictionary.chAndRoyal)
                        End If

                        If Not words Is Nothing Then
                            For j As Integer = 0 To words.Length - 1
                                Me.suggestedList.Items.Add(words(j).word)
                            Next
                            ' The first suggestion is placed in the replacement box, so Change
                            ' applies it unless the user picks another.
                            Me.tbReplaceWith.Text = words(0).word
                        Else
                            Me.tbReplaceWith.Text = ""
                        End If
                    End If

                    Return True
                End If
            End If
            Return False
        Catch ex As Exception
            ' Rethrows with only the message, which the calling handler then shows in its own box.
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds a ce key from a plain word with ceGen and returns the dictionary's words for that
    ''' key. An empty word or empty key skips the lookup, and the function then returns Nothing.
    ''' </summary>
    Public Function getSuggestions(ByVal w As String, Optional ByVal khDict As KhDictionary = KhDictionary.chAndRoyal) As KhmerWord()
        Try
            If StrComp(w, "") <> 0 AndAlso StrComp(w, Nothing) <> 0 Then
                'generate CE 
                Dim ce As String = Me.khmerworddetector.ceGen.generateCE(w)
                If StrComp(ce, "") <> 0 AndAlso StrComp(ce, Nothing) <> 0 Then

                    If khDict = KhDictionary.chounnat Then
                        Return Me.khmerworddetector.dicts.khDictionary.getWordsFromChounnat(ce)
                    Else
                        Return Me.khmerworddetector.dicts.khDictionary.getWordsFromChAndRoyal(ce)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Uses the ce key already held by the segment and fetches the words only after the existence
    ''' check for the chosen dictionary succeeds. If no words are fetched, it returns Nothing, which
    ''' callers treat as no suggestions.
    ''' </summary>
    Public Function getSuggestions(ByVal w As wordRange, Optional ByVal khDict As KhDictionary = KhDictionary.chAndRoyal) As KhmerWord()
        Try
            If w.word.ce Is Nothing = False Or StrComp(w.word.ce, "") <> 0 Then
                If khDict = KhDictionary.chounnat Then
                    If Me.khmerworddetector.dicts.khDictionary.existCEInChounnat(w.word.ce) = True Then
                        Return Me.khmerworddetector.dicts.khDictionary.getWordsFromChounnat(w.word.ce)
                    End If
                Else
                    If Me.khmerworddetector.dicts.khDictionary.existCEInChAndRoyal(w.word.ce) = True Then
                        Return Me.khmerworddetector.dicts.khDictionary.getWordsFromChAndRoyal(w.word.ce)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Adds d to the startRange of every entry from index to the end. For example, with starts 10
    ''' and 20 and d = -2, moving from index 0 gives 8 and 18.
    ''' </summary>
    Private Sub moveStartPosition(ByVal index As Integer, ByRef falsewords() As wordRange, ByVal d As Integer)
        Try
            For i As Integer = index To falsewords.Length - 1
                falsewords(i).startRange = falsewords(i).startRange + d
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the detector when the form loads. If that fails, the message is shown and End stops
    ''' the application, because no button can work without the detector.
    ''' </summary>
    Private Sub khSpellCheck_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            khmerworddetector = New ErrorWordDetector(TALRITECSearchEngine.SegmentationAlgorithm.ONE_BEST)
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + "Exception Source : " + ex.Source, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Wordsmith Lab")
            End
        End Try
    End Sub
End Class
