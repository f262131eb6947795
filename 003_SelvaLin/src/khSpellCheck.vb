Imports TALRITECSearchEngine
Imports TALRITECErrorWordDetector

Partial Public Class khSpellCheck

    ''' <summary>
    ''' STAThread gives the UI thread the single-threaded apartment that Windows Forms and the Word
    ''' COM interop calls made from this form need.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New khSpellCheck)
    End Sub

    Public Sub New()
        MyBase.New()
        ' Visual styles are switched on before InitializeComponent so that every control it
        ' creates picks them up.
        System.Windows.Forms.Application.EnableVisualStyles()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Talks to the open Word document: it tells whether Word is available, hands out the next
    ''' chunk of Khmer text, and takes back the edited text.
    ''' </summary>
    Private wordChecker As KhmerWordAutomationSpellChecker
    ''' <summary>
    ''' True when the settings file selects the dictionary used by every True branch below;
    ''' getDictType re-reads it before each chunk is segmented.
    ''' </summary>
    Private DictState As Boolean = False
    Private DELIMITER As String = "    " & vbCrLf
    Private khmerworddetector As ErrorWordDetector
    ''' <summary>
    ''' Misspelled segments of the chunk on screen, in text order, each with its character offset in
    ''' rtbSentence; Nothing when the last chunk had no errors.
    ''' </summary>
    Private falsewords() As wordRange
    ''' <summary>
    ''' Segmentation of the chunk being shown; Detect clears it after rendering so that segmentView
    ''' segments again on its next call.
    ''' </summary>
    Private result As Collection
    ''' <summary>
    ''' Position in falsewords of the misspelling currently highlighted; viewSuggestions moves it
    ''' forward through its ByRef parameter.
    ''' </summary>
    Private index As Integer
    Private finishedParagraph As Boolean = False

    ''' <summary>
    ''' Detect errors in the given sentence from Microsoft Word
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Detect() As Boolean
        ' Pushing the box text to wordChecker first writes the user's edits to the previous chunk
        ' back before the next chunk is fetched.
        Try
            wordChecker.ReplaceText = rtbSentence.Text

            If wordChecker.WordApplication = True Then
                falsewords = Nothing
                finishedParagraph = False

                suggestedList.Items.Clear()
                tbReplaceWith.Clear()
                Dim strTest As String

                ' Fetches and segments chunks until one holds an unknown segment, or until
                ' GetKhmerWord returns Nothing. DoEvents keeps the form painted while a long
                ' document is scanned; the form is disabled so that no click runs a handler meanwhile.
                Me.Enabled = False
                Do
                    Application.DoEvents()
                    strTest = wordChecker.GetKhmerWord()
                    If Not IsNothing(strTest) Then

                        ' The settings file is read again for every chunk, so a dictionary change
                        ' made while the form is open takes effect on the next chunk.
                        Call getDictType()
                        If DictState Then
                            lbDictionary.Text = "The Spell checker application is using the TALRITEC Dictionary"
                            result = khmerworddetector.getBestSegmentations(strTest, KhDictionary.TALRITECDict, SegmentationAlgorithm.MaximalMatching)
                        Else
                            lbDictionary.Text = "The Spell checker application is using the Chuon Nath Dictionary"
                            result = khmerworddetector.getBestSegmentations(strTest, KhDictionary.Chuonnat, SegmentationAlgorithm.MaximalMatching)
                        End If

                        For Each segItem As SegWord In result
                            If segItem.state = False Then
                                ' Leaves the loop with result still holding the chunk that
                                ' contains the error, so the rendering below shows that chunk.
                                GoTo StepExit
                            End If
                        Next
                    End If
                Loop While IsNothing(strTest) = False
StepExit:
                Me.Enabled = True

                ' The box is rebuilt by appending one segment at a time. With the selection at the
                ' end, SelectionStart before each append is that segment's offset. For example, a
                ' good "ab" followed by a bad "cde" stores startRange 2 for "cde".
                rtbSentence.Clear()

                Dim goodwordnumber As Integer
                Dim falsewordnumber As Integer

                ' result is Nothing only when no chunk was returned at all, and then the method
                ' reports False. If every chunk was clean, the last chunk is still shown, with
                ' falsewords left Nothing.
                If Not IsNothing(result) Then
                    For Each segItem As SegWord In result
                        If segItem.state = False Then
                            ' ReDim Preserve grows the array by one for each misspelling, so
                            ' falsewordnumber is both the count and the next free slot.
                            ReDim Preserve falsewords(falsewordnumber)
                            rtbSentence.SelectionColor = Color.Red
                            falsewords(falsewordnumber).startRange = rtbSentence.SelectionStart
                            falsewords(falsewordnumber).word = segItem
                            falsewordnumber = falsewordnumber + 1
                            rtbSentence.SelectedText = segItem.Word
                        Else
                            goodwordnumber = goodwordnumber + 1
                            ' Good segments with a tag are shown in gray and untagged ones in
                            ' black; misspellings are red.
                            If segItem.tag = vbNullString Then
                                rtbSentence.SelectionColor = Color.Black
                            Else
                                rtbSentence.SelectionColor = Color.Gray
                            End If
                            rtbSentence.SelectedText = segItem.Word
                        End If
                    Next
                    If Not result Is Nothing Then
                        ' For example, three segments give "Word count : 3 words" and one segment
                        ' gives "1 word".
                        lbl.Text = "Word count : " & result.Count & IIf(result.Count > 1, " words", " word")
                    Else
                        lbl.Text = "Word count : 0 word"
                    End If
                    index = 0
                    result = Nothing

                    ' Passing the index field ByRef lets viewSuggestions skip to the first
                    ' misspelling and highlight it.
                    viewSuggestions(0, falsewords)
                Else
                    Return False
                End If
                Return True
            Else
                ' Word is no longer available, so the form closes and nothing is returned.
                Me.Close()
            End If
        Catch ex As Exception
            ' Rethrown with only the message, so callers see neither the original exception type
            ' nor its stack.
            Me.Enabled = True
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Get Type of Dictionary that is being used
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub getDictType()
        Try
            Dim reader As IO.StreamReader
            ' A relative path, so it is resolved against the process's current directory, which
            ' the error message below also reports.
            reader = IO.File.OpenText(".\Config file\Wordsetting.dat")
            Dim strword() As String
            ' Split on carriage return only, so each field after the first can still begin with a
            ' line feed. The fifth field decides DictState, and a value of 1 selects the True
            ' dictionary.
            strword = reader.ReadToEnd().Split(vbCr)
            If CDbl(strword(4)) = 1 Then
                DictState = True
            Else
                DictState = False
            End If
            strword = Nothing
            reader.Close()
        Catch ex As Exception
            ' A missing file, fewer than five fields or a non-numeric fifth field all land here.
            ' End then stops the whole application rather than just the form.
            MsgBox("File not Found: < " & _
                    IO.Directory.GetCurrentDirectory & _
                    "\Config file\Wordsetting.dat> is missing." & _
                    vbNewLine & "Please check for the file again.", MsgBoxStyle.Exclamation, "Northwind Language Group")
            End
        End Try
    End Sub

    Private Sub btnresume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnresume.Click
        Try
            If wordChecker.WordApplication Then
                ' Resume comes before Detect so that Detect's GetKhmerWord continues in the
                ' document after the current chunk.
                wordChecker.Resume()
                Detect()
            Else
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Northwind Language Group")
        End Try
    End Sub

    Public Function segmentView(ByVal text As String) As Collection
        Try
            ' Segments only when nothing is cached. A second call before Detect clears result
            ' returns the same collection even for different text.
            If result Is Nothing Then
                If DictState Then
                    result = khmerworddetector.getBestSegmentations(text, KhDictionary.TALRITECDict, SegmentationAlgorithm.MaximalMatching)
                Else
                    result = khmerworddetector.getBestSegmentations(text, KhDictionary.Chuonnat, SegmentationAlgorithm.MaximalMatching)
                End If
            End If
            Return result
        Catch ex As Exception
            ' After the message the function falls through and returns Nothing.
            MsgBox(ex.Message & vbNewLine & "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Northwind Language Group")
        End Try
    End Function

    Private Sub btnIgnoreOnce_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIgnoreOnce.Click
        Try
            If Not falsewords Is Nothing Then
                If index < falsewords.Length Then
                    ' Marking the entry as handled makes viewSuggestions skip it here and on any
                    ' later pass.
                    falsewords(index).word.state = True
                    index += 1
                    ' viewSuggestions returns False once index has passed the last entry; Detect
                    ' then moves on to the next chunk.
                    If viewSuggestions(index, falsewords) = False Then Me.Detect()
                Else
                    Me.Detect()
                End If
            Else
                MsgBox("Please select Detect Error first", MsgBoxStyle.Information, "Northwind Language Group")
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Northwind Language Group")
        End Try
    End Sub

    Private Sub btnIgnoreAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIgnoreAll.Click
        Try
            If Not falsewords Is Nothing Then
                Dim k As Integer
                ' The highlighted misspelling is the word to ignore; every entry whose text
                ' matches it is treated as that word.
                Dim word As String = rtbSentence.SelectedText.Trim
                ' The scan starts one entry before index, clamped at entry 0.
                If index = 0 Then index = 1
                For k = index - 1 To falsewords.Length - 1
                    If falsewords(k).word.Word = word Then

                        ' Each match is selected in turn, so the last match remains highlighted
                        ' when the loop ends.
                        rtbSentence.SelectionStart = falsewords(k).startRange
                        rtbSentence.SelectionLength = falsewords(k).word.Word.Length
                        rtbSentence.Select()

                        falsewords(k).word.state = True
                        ' index is moved forward only while matches are contiguous with it; later
                        ' entries are left for viewSuggestions to skip by their state.
                        If index = k Then index = index + 1
                    End If
                Next k
                If index < falsewords.Length Then
                    If Not viewSuggestions(index, falsewords) Then Me.Detect()
                Else
                    Me.Detect()
                End If
            Else
                MsgBox("Please select Detect Error first", MsgBoxStyle.Information, "Northwind Language Group")
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Northwind Language Group")
        End Try

    End Sub

    Private Sub BtnAutoCorrect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAutoCorrect.Click
        Try
            If Not falsewords Is Nothing Then
                Dim wordsuggestion() As KhmerWord
                Dim k As Integer
                ' Only misspellings from the current position onward that are not yet handled are
                ' corrected. Entries with no suggestion keep their text and their red color.
                For k = index To falsewords.Length - 1
                    If DictState Then
                        wordsuggestion = Me.getSuggestions(falsewords(k), KhDictionary.TALRITECDict)
                    Else
                        wordsuggestion = Me.getSuggestions(falsewords(k), KhDictionary.Chuonnat)
                    End If
                    If Not wordsuggestion Is Nothing AndAlso Not falsewords(k).word.state Then
                        rtbSentence.SelectionStart = falsewords(k).startRange
                        rtbSentence.SelectionLength = falsewords(k).word.Word.Length
                        rtbSentence.Select()
                        rtbSentence.SelectionColor = Color.Blue
                        ' Later offsets are shifted before the replacement, while SelectedText
                        ' still holds the old word. Replacing a 3-character word with a
                        ' 5-character one adds 2 to the startRange of every later entry.
                        If wordsuggestion(0).word.Length <> rtbSentence.SelectedText.Length Then
                            moveStartPosition(k + 1, falsewords, wordsuggestion(0).word.Length - rtbSentence.SelectedText.Length)
                        End If
                        rtbSentence.SelectedText = wordsuggestion(0).word
                    End If
                Next k
                MsgBox("Already Finished Autocorrection", MsgBoxStyle.Information, "Northwind Language Group")
                ' index moves past the last entry, so the next Change or Ignore writes the chunk
                ' back and moves on.
                index = falsewords.Length
                finishedParagraph = True
            Else
                MsgBox("Please select Detect Error first", MsgBoxStyle.Information, "Northwind Language Group")
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Northwind Language Group")
        End Try
    End Sub

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub suggestedList_Selected(ByVal sender As Object, ByVal e As EventArgs) Handles suggestedList.SelectedIndexChanged
        Try
            ' Only a single selected suggestion is copied into the replace box; with none or
            ' several selected, the box is cleared.
            If suggestedList.SelectedItems.Count = 1 Then
                tbReplaceWith.Text = suggestedList.SelectedItems(0)
            Else
                tbReplaceWith.Clear()
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Northwind Language Group")
        End Try
    End Sub

    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click
        Try
            If Not falsewords Is Nothing Then
                If index < falsewords.Length Then
                    Dim diff As Integer

                    ' The comparison is parsed as (Text = "") = False, so it replaces only when
                    ' the box holds text. An empty box leaves the word unchanged and just moves
                    ' on, like Ignore Once.
                    If tbReplaceWith.Text = "" = False Then
                        ' The length difference is taken while the misspelling is still selected;
                        ' diff stays 0 when nothing was replaced.
                        diff = tbReplaceWith.TextLength - rtbSentence.SelectedText.Length
                        rtbSentence.SelectionColor = Color.Blue
                        rtbSentence.SelectedText = tbReplaceWith.Text
                    End If
                    falsewords(index).word.state = True
                    index = index + 1
                    ' A non-zero Integer converts to True, so offsets shift only when the lengths
                    ' differ. They shift from the new index, because entries up to the replaced
                    ' one lie before it in the text.
                    If diff Then moveStartPosition(index, falsewords, diff)
                    tbReplaceWith.Text = ""
                    If viewSuggestions(index, falsewords) = False Then Me.Detect()
                Else
                    Me.Detect()
                End If
            Else
                MsgBox("Please select Detect Error first", MsgBoxStyle.Information, "Northwind Language Group")
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Northwind Language Group")
        End Try
    End Sub

    Private Sub BtnChangeAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChangeAll.Click
        Try
            If Not falsewords Is Nothing Then
                ' The text to match is the highlighted misspelling, read before any selection
                ' below changes it.
                Dim word As String = rtbSentence.SelectedText.Trim
                Dim k As Integer
                Dim diff As Integer

                If tbReplaceWith.Text = "" = False Then
                    diff = tbReplaceWith.TextLength - rtbSentence.SelectedText.Length
                    For k = index To falsewords.Length - 1
                        If falsewords(k).word.Word = word Then
                            rtbSentence.SelectionStart = falsewords(k).startRange
                            rtbSentence.SelectionLength = falsewords(k).word.Word.Length
                            rtbSentence.Select()

                            rtbSentence.SelectionColor = Color.Blue
                            rtbSentence.SelectedText = tbReplaceWith.Text
                            ' The stored word is overwritten with the replacement, so later
                            ' comparisons and offset lengths use the new text.
                            falsewords(k).word.Word = tbReplaceWith.Text
                            falsewords(k).word.state = True

                            ' Shifts only the entries after the one just replaced, so each later
                            ' match is found at its new offset when the loop reaches it.
                            If diff Then moveStartPosition(k + 1, falsewords, diff)

                            If index = k Then index = index + 1
                        End If
                    Next k
                Else
                    ' With an empty replacement box nothing is changed, and the current
                    ' misspelling is simply passed over.
                    index = index + 1
                End If
                tbReplaceWith.Text = ""
                If index < falsewords.Length Then
                    If Not viewSuggestions(index, falsewords) Then Me.Detect()
                Else
                    Me.Detect()
                End If
            Else
                MsgBox("Please select Detect Error first", MsgBoxStyle.Information, "Northwind Language Group")
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Northwind Language Group")
        End Try
    End Sub

    ''' <summary>
    ''' The index parameter hides the field of the same name. Callers pass the field, so the
    ''' skipping below changes the form's position.
    ''' </summary>
    Private Function viewSuggestions(ByRef index As Integer, ByVal falsewords() As wordRange) As Boolean
        Try
            If Not falsewords Is Nothing AndAlso _
            index < falsewords.Length AndAlso _
            index >= 0 Then
                ' Skips entries already resolved by the ignore, change or change-all handlers.
                While index < falsewords.Length AndAlso _
                    falsewords(index).word.state = True
                    index = index + 1
                End While

                If index < falsewords.Length Then
                    rtbSentence.SelectionStart = falsewords(index).startRange
                    rtbSentence.SelectionLength = falsewords(index).word.Word.Length
                    rtbSentence.Select()

                    suggestedList.Items.Clear()
                    Dim wordsuggestion() As KhmerWord
                    If DictState Then
                        wordsuggestion = getSuggestions(falsewords(index), KhDictionary.TALRITECDict)
                    Else
                        wordsuggestion = getSuggestions(falsewords(index), KhDictionary.Chuonnat)
                    End If
                    If Not wordsuggestion Is Nothing Then
                        Dim i As Integer
                        For i = 0 To wordsuggestion.Length - 1
                            suggestedList.Items.Add(wordsuggestion(i).word)
                        Next i
                        tbReplaceWith.Text = wordsuggestion(0).word
                    Else
                        tbReplaceWith.Text = ""
                    End If
                End If
                ' Returns False when the skip loop ran past the last entry, so the caller calls
                ' Detect.
                Return index < falsewords.Length
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Looks the word up in the chosen dictionary by the key that ceGen.generateCE builds from it.
    ''' An empty word or empty key falls through and returns Nothing, which callers treat as "no
    ''' suggestions".
    ''' </summary>
    Public Function getSuggestions(ByVal w As String, Optional ByVal khDict As KhDictionary = KhDictionary.TALRITECDict) As KhmerWord()
        Try
            If w <> "" AndAlso w <> Nothing Then
                Dim ce As String = khmerworddetector.ceGen.generateCE(w)
                If ce <> "" AndAlso ce <> Nothing Then
                    If khDict = KhDictionary.Chuonnat Then
                        Return khmerworddetector.dicts.khDictionary.getWordsFromChounnat(ce)
                    Else
                        Return khmerworddetector.dicts.khDictionary.getWordsFromChAndRoyal(ce)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Looks up by the key stored on the segment and returns suggestions only when that key exists
    ''' in the chosen dictionary; otherwise it returns Nothing.
    ''' </summary>
    Public Function getSuggestions(ByVal w As wordRange, Optional ByVal khDict As KhDictionary = KhDictionary.TALRITECDict) As KhmerWord()
        Try
            If Not w.word.ce Is Nothing Or w.word.ce <> "" Then
                If khDict = KhDictionary.Chuonnat Then
                    If khmerworddetector.dicts.khDictionary.existCEInChounnat(w.word.ce) Then Return khmerworddetector.dicts.khDictionary.getWordsFromChounnat(w.word.ce)
                Else
                    If khmerworddetector.dicts.khDictionary.existCEInChAndRoyal(w.word.ce) Then Return khmerworddetector.dicts.khDictionary.getWordsFromChAndRoyal(w.word.ce)
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Adds d to the offset of every entry from index to the end, keeping startRange in step with
    ''' the box after a replacement changes its length.
    ''' </summary>
    Private Sub moveStartPosition(ByVal index As Integer, ByRef falsewords() As wordRange, ByVal d As Integer)
        Try
            Dim i As Integer
            For i = index To falsewords.Length - 1
                falsewords(i).startRange += d
            Next i
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Private Sub khSpellCheck_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Both helpers must exist before Detect runs, because Detect segments text through
            ' khmerworddetector and reads text through wordChecker.
            khmerworddetector = New ErrorWordDetector(SegmentationAlgorithm.MaximalMatching)
            wordChecker = New KhmerWordAutomationSpellChecker
            If wordChecker.WordApplication = True Then
                ' The form closes when Word is unavailable or when the document yields no text at
                ' all.
                If Not Me.Detect Then
                    Me.Close()
                End If
            Else
                Me.Close()
            End If
        Catch ex As Exception
            ' Any failure while starting up shows the message, and End then terminates the
            ' process.
            MsgBox(ex.Message & vbNewLine & "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Northwind Language Group")
            End
        End Try
    End Sub

End Class
