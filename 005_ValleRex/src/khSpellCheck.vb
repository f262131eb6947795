Imports System.IO

Public Class khSpellCheck

    ''' <summary>
    ''' The single-threaded apartment attribute gives the UI thread the threading model that Windows
    ''' Forms and COM calls expect. Application.Run keeps the process alive until this form closes
    ''' or an End statement runs.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()

        Application.Run(New khSpellCheck())
    End Sub

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        Application.EnableVisualStyles()
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call



    End Sub

    Private DELIMITER As String = "    " & vbCrLf
    Private khmerworddetector As PLCErrorWordDetector.ErrorWordDetector
    ''' <summary>
    ''' Holds only the words the segmenter rejected, in text order, each with its start offset in
    ''' rtbSentence. Every edit that changes a word's length must shift the offsets of the later
    ''' entries.
    ''' </summary>
    Private falsewords() As wordRange
    ''' <summary>
    ''' Holds the segmentation of the current text only while detectError rebuilds the box; it is
    ''' set back to Nothing afterwards.
    ''' </summary>
    Private result As Collection
    ''' <summary>
    ''' Position in falsewords of the word currently on display. The button handlers advance it, and
    ''' viewSuggestions moves it further past words already marked as handled.
    ''' </summary>
    Private index As Integer
    Private finishedParagraph As Boolean = False
    ''' <summary>
    ''' True selects the PLC dictionary for segmentation and False selects Chounnat. The value is
    ''' read once from the config file in getDictType.
    ''' </summary>
    Private DictState As Boolean = False
    Private list As Collection

    ''' <summary>
    ''' Marks the current word as handled without touching the text, then shows the next unhandled
    ''' word. When none is left, it moves on to the next shape.
    ''' </summary>
    Private Sub btnIgnoreOnce_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIgnoreOnce.Click
        Try
            If Not falsewords Is Nothing Then
                If index < falsewords.Length Then
                    falsewords(index).word.state = True
                    index += 1
                    If Not viewSuggestions(index, falsewords) Then
                        Call nextSlide()
                    End If
                Else
                    Call nextSlide()
                End If
                Exit Sub
            Else
                MsgBox("Please select Detect Error first.", MsgBoxStyle.Information, "Contoso Language Lab")
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Contoso Language Lab")
        End Try
    End Sub

    ''' <summary>
    ''' Marks every remaining error whose text equals the selected word, starting the scan one entry
    ''' before index, or at 0 when index is 0. When the current word matches, index is advanced past
    ''' it.
    ''' </summary>
    Private Sub btnIgnoreAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIgnoreAll.Click
        Try
            If Not falsewords Is Nothing Then
                Dim str As String = rtbSentence.SelectedText.Trim()
                Dim i As Integer
                If index = 0 Then index = 1
                For i = index - 1 To falsewords.Length - 1
                    If falsewords(i).word.Word = str Then
                        rtbSentence.SelectionStart = falsewords(i).startRange
                        rtbSentence.SelectionLength = falsewords(i).word.Word.Length
                        rtbSentence.Select()
                        falsewords(i).word.state = True
                        ' Only the entry at index itself moves index forward; later matches are
                        ' skipped afterwards by the state check in viewSuggestions.
                        If index = i Then index += 1
                    End If
                Next
                If index < falsewords.Length Then
                    If Not viewSuggestions(index, falsewords) Then
                        Call nextSlide()
                    End If
                Else
                    Call nextSlide()
                End If

            Else
                MsgBox("Please select Detect Error first.", MsgBoxStyle.Information, "Contoso Language Lab")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Contoso Language Lab")
        End Try

    End Sub

    ''' <summary>
    ''' Replaces every error from index onward that is not yet handled with its first dictionary
    ''' suggestion and leaves words without suggestions untouched. It always finishes by moving to
    ''' the next shape.
    ''' </summary>
    Private Sub BtnAutoCorrect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAutoCorrect.Click
        Try
            If Not falsewords Is Nothing Then
                Dim suggestions() As PLCSearchEngine.KhmerWord
                Dim i As Integer
                For i = index To falsewords.Length - 1
                    If radioChounnat.Checked Then
                        suggestions = getSuggestions(falsewords(i), PLCErrorWordDetector.KhDictionary.CHOUNNATH)
                    Else
                        suggestions = getSuggestions(falsewords(i), PLCErrorWordDetector.KhDictionary.PLC)
                    End If
                    If Not suggestions Is Nothing AndAlso Not falsewords(i).word.state Then
                        rtbSentence.SelectionStart = falsewords(i).startRange
                        rtbSentence.SelectionLength = falsewords(i).word.Word.Length
                        rtbSentence.Select()
                        rtbSentence.SelectionColor = Color.Blue
                        ' The shift must be computed while the old word is still selected, because
                        ' assigning SelectedText changes the selection. For example, a 3-character
                        ' word replaced by 5 characters moves every later start by +2.
                        If suggestions(0).word.Length <> rtbSentence.SelectedText.Length Then
                            moveStartPosition(i + 1, falsewords, suggestions(0).word.Length - rtbSentence.SelectedText.Length)
                        End If
                        rtbSentence.SelectedText = suggestions(0).word
                    End If
                Next
                Call nextSlide()
            Else
                MsgBox("Please select Detect Error first.", MsgBoxStyle.Information, "Contoso Language Lab")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Contoso Language Lab")
        End Try

    End Sub

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub suggestedList_Selected(ByVal sender As Object, ByVal e As System.EventArgs) Handles suggestedList.SelectedIndexChanged
        Try
            If suggestedList.SelectedItems.Count = 1 Then
                tbReplaceWith.Text = suggestedList.SelectedItems(0)
            Else
                tbReplaceWith.Clear()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Contoso Language Lab")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the selected word with the text in tbReplaceWith, if any. An empty box still marks
    ''' the word as handled, and checkLength stays 0, so no offsets move.
    ''' </summary>
    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click
        Try
            If Not falsewords Is Nothing Then
                If index < falsewords.Length Then
                    Dim checkLength As Integer
                    If tbReplaceWith.Text <> "" Then
                        ' The length difference is taken before the replacement, while
                        ' SelectedText still holds the misspelled word.
                        checkLength = tbReplaceWith.TextLength - rtbSentence.SelectedText.Length
                        rtbSentence.SelectionColor = Color.Blue
                        rtbSentence.SelectedText = tbReplaceWith.Text
                    End If
                    falsewords(index).word.state = True
                    index += 1
                    If Not checkLength = 0 Then
                        ' index already points past the replaced word, so only the words that
                        ' follow it are shifted.
                        moveStartPosition(index, falsewords, checkLength)
                    End If
                    tbReplaceWith.Text = ""
                    If Not viewSuggestions(index, falsewords) Then
                        Call nextSlide()
                    End If
                Else
                    Call nextSlide()
                End If
            Else
                MsgBox("Please select Detect Error first.", MsgBoxStyle.Information, "Contoso Language Lab")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Contoso Language Lab")
        End Try
    End Sub

    ''' <summary>
    ''' Every match has the same text as the selection, so the one length difference computed here
    ''' applies to each replacement. With an empty replacement box, the current word is simply
    ''' skipped.
    ''' </summary>
    Private Sub BtnChangeAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChangeAll.Click
        Try
            If Not falsewords Is Nothing Then
                Dim str As String = rtbSentence.SelectedText.Trim()
                If tbReplaceWith.Text <> "" Then

                    Dim checkLength As Integer = tbReplaceWith.TextLength - rtbSentence.SelectedText.Length
                    Dim i As Integer
                    For i = index To falsewords.Length - 1
                        If falsewords(i).word.Word = str Then
                            rtbSentence.SelectionStart = falsewords(i).startRange
                            rtbSentence.SelectionLength = falsewords(i).word.Word.Length
                            rtbSentence.Select()
                            rtbSentence.SelectionColor = Color.Blue
                            rtbSentence.SelectedText = tbReplaceWith.Text
                            ' The stored word text is updated to match what now sits in the box.
                            falsewords(i).word.Word = tbReplaceWith.Text
                            falsewords(i).word.state = True
                            If Not checkLength = 0 Then
                                ' Shifting from i + 1 keeps the following matches aligned before
                                ' the loop reaches them. For example, with two matches at 4 and 12
                                ' and a replacement 1 character longer, the second match moves to
                                ' 13 before it is selected.
                                moveStartPosition(i + 1, falsewords, checkLength)
                            End If
                            If index = i Then index += 1
                        End If
                    Next
                Else
                    index += 1
                End If
                tbReplaceWith.Text = ""
                If index < falsewords.Length Then
                    If Not viewSuggestions(index, falsewords) Then
                        Call nextSlide()
                    End If
                Else
                    Call nextSlide()
                End If

            Else
                MsgBox("Please select Detect Error first.", MsgBoxStyle.Information, "Contoso Language Lab")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Contoso Language Lab")
        End Try
    End Sub

    ''' <summary>
    ''' index is ByRef, so the caller's position is moved past already-handled words. The function
    ''' returns False when the list is Nothing or no unhandled word is left, and callers treat that
    ''' as the end of this shape.
    ''' </summary>
    Private Function viewSuggestions(ByRef index As Integer, ByVal falsewords() As wordRange) As Boolean
        Try
            If Not falsewords Is Nothing AndAlso index < falsewords.Length _
                        AndAlso index >= 0 Then
                While index < falsewords.Length AndAlso falsewords(index).word.state = True
                    index += 1
                End While
                If index < falsewords.Length Then
                    rtbSentence.SelectionStart = falsewords(index).startRange
                    rtbSentence.SelectionLength = falsewords(index).word.Word.Length
                    rtbSentence.Select()
                    suggestedList.Items.Clear()
                    Dim suggestedSpellings() As PLCSearchEngine.KhmerWord
                    If radioChounnat.Checked Then
                        suggestedSpellings = getSuggestions(falsewords(index), PLCErrorWordDetector.KhDictionary.CHOUNNATH)
                    Else
                        suggestedSpellings = getSuggestions(falsewords(index), PLCErrorWordDetector.KhDictionary.PLC)
                    End If
                    If Not suggestedSpellings Is Nothing Then
                        Dim j As Integer
                        For j = 0 To suggestedSpellings.Length - 1

                            suggestedList.Items.Add(suggestedSpellings(j).word)
                        Next
                        ' The first suggestion is pre-filled so Change can be pressed straight
                        ' away.
                        tbReplaceWith.Text = suggestedSpellings(0).word
                    Else
                        tbReplaceWith.Text = ""
                    End If
                End If
                Return index < falsewords.Length
            End If
            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Looks up candidates from raw text: the text is first turned into a key by ceGen, then the
    ''' chosen dictionary is queried with it. An empty input or an empty key falls through and
    ''' returns Nothing.
    ''' </summary>
    Public Function getSuggestions(ByVal w As String, Optional ByVal khDict As PLCErrorWordDetector.KhDictionary = PLCErrorWordDetector.KhDictionary.PLC) As PLCSearchEngine.KhmerWord()
        Try
            If w <> "" AndAlso w <> vbNullString Then
                Dim ce As String = khmerworddetector.ceGen.generateCE(w)
                If ce <> "" AndAlso ce <> vbNullString Then
                    If khDict = PLCErrorWordDetector.KhDictionary.CHOUNNATH Then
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
    ''' Uses the key already stored on the segmented word. The dictionary is queried only when its
    ''' existence check passes, so an unknown key returns Nothing.
    ''' </summary>
    Public Function getSuggestions(ByVal w As wordRange, Optional ByVal khDict As PLCErrorWordDetector.KhDictionary = PLCErrorWordDetector.KhDictionary.PLC) As PLCSearchEngine.KhmerWord()
        Dim suggestedSpellings() As PLCSearchEngine.KhmerWord
        Try
            If Not w.word.ce Is vbNullString Or w.word.ce <> "" Then
                If khDict = PLCErrorWordDetector.KhDictionary.CHOUNNATH Then
                    If khmerworddetector.dicts.khDictionary.existCEInChounnat(w.word.ce) Then
                        suggestedSpellings = khmerworddetector.dicts.khDictionary.getWordsFromChounnat(w.word.ce)
                    End If
                Else
                    If khmerworddetector.dicts.khDictionary.existCEInChAndRoyal(w.word.ce) Then
                        suggestedSpellings = khmerworddetector.dicts.khDictionary.getWordsFromChAndRoyal(w.word.ce)
                    End If
                End If
            End If
            Return suggestedSpellings
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Adds d to the start offset of every entry from index to the end. Negative d handles shorter
    ''' replacements.
    ''' </summary>
    Private Sub moveStartPosition(ByVal index As Integer, ByRef falsewords() As wordRange, ByVal d As Integer)
        Try
            Dim i As Integer
            For i = index To falsewords.Length - 1
                falsewords(i).startRange += d
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The static counter persists across calls and is 1-based to match Collection. It names the
    ''' shape currently on display, which is item 1 when the form first loads.
    ''' </summary>
    Private Function nextSlide()
        Static i As Integer = 1
        Dim w As WordAdd

        Try
            ' The collection is fetched again on every call. A Nothing result leaves the counter
            ' unchanged.
            list = DataModule.getArrayofString()
            If list Is Nothing Then Exit Function
            If i <= list.Count Then
                w = list.Item(i)
                ' The first four characters of the shape address choose the last argument passed
                ' to writeToPP when the edited text is written back.
                If w.pAdd.Substring(0, 4) = "Diag" _
                    Or w.pAdd.Substring(0, 4) = "Grou" _
                    Or w.pAdd.Substring(0, 4) = "Text" _
                    Or w.pAdd.Substring(0, 4) = "Rect" _
                    Or w.pAdd.Substring(0, 4) = "Oval" _
                    Or w.pAdd.Substring(0, 4) = "Auto" Then
                    writeToPP(Me.rtbSentence.Text, w.pAdd, False)
                Else
                    writeToPP(Me.rtbSentence.Text, w.pAdd, True)
                End If
            End If
            'next slide
            If i < list.Count Then
                ' Loads item i + 1 into the editor and runs detection on it, then selects its
                ' slide and shape in PowerPoint.
                w = list.Item(i + 1)
                rtbSentence.Text = w.pWord
                detectError()
                w.pSlide.Select()
                w.pShape.Select()
            Else
                ' After the last shape, End terminates the whole application rather than just
                ' closing the form.
                MsgBox("The spelling check is completed for the entire presentation.", _
                     MsgBoxStyle.Information, "Contoso Language Lab...")
                End
            End If
            i += 1
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Contoso Language Lab")
        End Try
    End Function

    ''' <summary>
    ''' Segments the current text and rebuilds rtbSentence from the segments. Each segment is
    ''' inserted at the caret, so SelectionStart before an insertion is that word's offset, which is
    ''' what falsewords records.
    ''' </summary>
    Private Sub detectError()
        Try
            Dim goodwordnumber As Integer
            Dim i As Integer
            Dim segw As PLCErrorWordDetector.SegWord
            falsewords = Nothing
            finishedParagraph = False
            suggestedList.Items.Clear()
            tbReplaceWith.Clear()
            If DictState Then
                lbDictionary.Text = "The Spell checker application is using the PLC Dictionary"
                ' DictState drives segmentation here, while suggestion lookups follow the radio
                ' buttons instead.
                result = khmerworddetector.getBestSegmentations(rtbSentence.Text, PLCErrorWordDetector.KhDictionary.PLC)
            Else
                lbDictionary.Text = "The Spell checker application is using the Chuon Nath Dictionary"
                result = khmerworddetector.getBestSegmentations(rtbSentence.Text, PLCErrorWordDetector.KhDictionary.CHOUNNATH)
            End If
            rtbSentence.Clear()
            For Each segw In result
                If segw.state = False Then
                    ' The array grows by one entry per rejected word. When every word is accepted,
                    ' it stays Nothing.
                    ReDim Preserve falsewords(i)
                    rtbSentence.SelectionColor = Color.Red
                    falsewords(i).startRange = rtbSentence.SelectionStart
                    falsewords(i).word = segw
                    i += 1
                    rtbSentence.SelectedText = segw.Word
                Else
                    goodwordnumber += 1
                    If segw.tag = vbNullString Then
                        rtbSentence.SelectionColor = Color.Black
                    Else
                        ' Accepted words carrying a tag are shown in gray, and untagged ones in
                        ' black.
                        rtbSentence.SelectionColor = Color.Gray
                    End If
                    rtbSentence.SelectedText = segw.Word
                End If
            Next

            If Not result Is Nothing Then
                lbl.Text = "Word count : " & result.Count & IIf(result.Count > 1, " words", " word")
            Else
                lbl.Text = "Word count : 0 word"
            End If
            Me.index = 0
            result = Nothing
            ' Every collected word still has state False, so the first entry is shown. A literal 0
            ' is passed, so Me.index is not changed by the call and matches the displayed word.
            viewSuggestions(0, falsewords)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Contoso Language Lab")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the settings file relative to the working directory, splits it on carriage returns and
    ''' uses the fifth line. A value of 1 selects the PLC dictionary.
    ''' </summary>
    Private Sub getDictType()
        Dim sr As StreamReader
        Try
            sr = File.OpenText("./Config file/PowerPointSetting.dat")
            Dim s() As String = sr.ReadToEnd().Split(vbCr)
            If CDbl(s(4)) = 1 Then
                DictState = True
            Else
                DictState = False
            End If
            s = Nothing
            sr.Close()
        Catch ex As Exception
            ' Any failure lands here, including a missing file, fewer than five lines or a
            ' non-numeric value; the message then names the file and the application exits.
            MsgBox("File not Found: " & Directory.GetCurrentDirectory() & "\Config file\PowerPointSetting.dat" & vbCrLf & "Please check for the file again.", _
                   MsgBoxStyle.Exclamation, "Contoso Language Lab")
            If Not sr Is Nothing Then sr.Close()
            End
        End Try
    End Sub

    Private Sub khSpellCheck_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The detector must exist, and DictState must be loaded, before getDataFromPP is
            ' called with them.
            khmerworddetector = New PLCErrorWordDetector.ErrorWordDetector
            getDictType()
            Dim items As Collection = getDataFromPP(khmerworddetector, DictState)
            If items.Count > 0 Then
                Dim w As WordAdd
                ' Collection items are 1-based, so this is the first shape; it matches the
                ' starting value of the counter in nextSlide.
                w = items(1)
                rtbSentence.Text = w.pWord
                detectError()
                w.pSlide.Select()
                w.pShape.Select()
                items = Nothing
            Else
                MsgBox("The spelling check is completed for the entire presentation.", _
                             MsgBoxStyle.Information, "Contoso Language Lab")
                ' With no text to check, the form closes, which also ends Application.Run.
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Contoso Language Lab")
            End
        End Try
    End Sub

End Class
