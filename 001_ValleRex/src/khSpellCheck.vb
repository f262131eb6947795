Option Explicit

Imports Microsoft.Office.Interop

Imports System.IO
Imports PLCErrorWordDetector
Imports PLCSearchEngine

''' <summary>
''' Walks the user through the text items gathered from the active Excel sheet, one at a time,
''' spell-checking each with ErrorWordDetector. khSpellCheck_Load reads the dictionary setting,
''' loads the items and shows the first. detecterror segments the text, redraws it with unknown
''' words in red and records each of them in falsewords with its character offset. The buttons move
''' the shared cursor index through falsewords and call viewSuggestions, which skips entries whose
''' state is True and selects the next one. When no words remain, nextCell writes the box's text
''' back and loads the next item. Replacements that change a word's length shift the offsets of all
''' later entries through moveStartPosition, so the selections stay aligned with the edited text.
''' </summary>
Public Class khSpellCheck

    Private DELIMITER As String = "    " & vbCrLf

    ''' <summary>
    ''' Created once in khSpellCheck_Load; detecterror and both getSuggestions overloads depend on
    ''' it.
    ''' </summary>
    Private khmerworddetector As ErrorWordDetector
    ''' <summary>
    ''' One entry per unknown segment, in text order, each holding the segment and its start offset
    ''' in rtbSentence. Stays Nothing when the text has no unknown words.
    ''' </summary>
    Private falsewords() As wordRange
    ''' <summary>
    ''' Holds the segmentation only while detecterror runs; it is reset to Nothing afterwards.
    ''' </summary>
    Private result As Collection
    ''' <summary>
    ''' Position in falsewords of the word being shown. A value equal to falsewords.Length means no
    ''' words are left.
    ''' </summary>
    Private index As Integer
    Private finishedParagraph As Boolean = False
    ''' <summary>
    ''' True when the config value read by getDictType is 1. It picks ChAndRoyal over Chounnat in
    ''' detecterror and radioPLC over radioChounnat in Load.
    ''' </summary>
    Private DictState As Boolean = False

    ''' <summary>
    ''' Visual styles are enabled before InitializeComponent builds the controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Application.EnableVisualStyles()
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Main() Method "
    ''' <summary>
    ''' Windows Forms and the COM calls into Excel both need a single-threaded apartment.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New khSpellCheck)
    End Sub
#End Region

#Region "Button Actions"

    ''' <summary>
    ''' Marks the current word with state True so later calls to viewSuggestions skip it. It then
    ''' advances index. viewSuggestions takes index ByRef and may push it further, past words that
    ''' are already marked.
    ''' </summary>
    Private Sub btnIgnoreOnce_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIgnoreOnce.Click
        Try
            If Not falsewords Is Nothing Then
                If index < falsewords.Length Then
                    falsewords(index).word.state = True
                    index = index + 1
                    If Not viewSuggestions(index, falsewords) Then nextCell()
                Else
                    nextCell()
                End If
            Else
                MsgBox("Please select Detect Error first.", MsgBoxStyle.Information, "Sample Language Lab")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Sample Language Lab")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the trimmed selection, which is the word viewSuggestions selected, as the word to
    ''' ignore everywhere from the current position on.
    ''' </summary>
    Private Sub btnIgnoreAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIgnoreAll.Click
        Try
            If Not falsewords Is Nothing Then
                Dim word As String = rtbSentence.SelectedText.Trim
                Dim i As Integer
                ' With index 0 the scan still starts at entry 0, and index becomes 1, so the first
                ' word counts as passed. Example: words A,B,A at index 0 give index 1. Both A
                ' entries are marked, and B at 1 is shown next.
                If index = 0 Then index = 1
                For i = index - 1 To falsewords.Length - 1
                    If (StrComp(falsewords(i).word.Word, word) = 0) Then
                        rtbSentence.SelectionStart = falsewords(i).startRange
                        rtbSentence.SelectionLength = falsewords(i).word.Word.Length
                        rtbSentence.Select()
                        falsewords(i).word.state = True
                        ' index moves only when the match is at the cursor itself. Because the
                        ' loop runs upward, a run of adjacent matches carries index past all of
                        ' them.
                        If index = i Then index = index + 1
                    End If
                Next
                If index < falsewords.Length Then
                    If Not viewSuggestions(index, falsewords) Then nextCell()
                Else
                    nextCell()
                End If
            Else
                MsgBox("Please select Detect Error first.", MsgBoxStyle.Information, "Sample Language Lab")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Sample Language Lab")
        End Try

    End Sub

    ''' <summary>
    ''' Replaces every word from index to the end that is not yet handled with the first suggestion
    ''' from the dictionary chosen by radioChounnat. Words with no suggestions are left as they are,
    ''' then the next item is loaded.
    ''' </summary>
    Private Sub BtnAutoCorrect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAutoCorrect.Click
        Try
            If Not falsewords Is Nothing Then
                Dim w As String
                Dim dicts() As KhmerWord
                Dim i As Integer
                For i = index To falsewords.Length - 1
                    If radioChounnat.Checked Then
                        dicts = getSuggestions(falsewords(i), PLCErrorWordDetector.KhDictionary.Chounnat)
                    Else
                        dicts = getSuggestions(falsewords(i), PLCErrorWordDetector.KhDictionary.ChAndRoyal)
                    End If
                    If Not dicts Is Nothing AndAlso Not falsewords(i).word.state Then
                        rtbSentence.SelectionStart = falsewords(i).startRange
                        rtbSentence.SelectionLength = falsewords(i).word.Word.Length
                        rtbSentence.Select()
                        rtbSentence.SelectionColor = Color.Blue

                        ' Later offsets are shifted before the write, using the old selected
                        ' length. Example: a 5-character word replaced by a 7-character one moves
                        ' every later start by +2.
                        If dicts(0).word.Length <> rtbSentence.SelectedText.Length Then
                            moveStartPosition(i + 1, falsewords, dicts(0).word.Length - rtbSentence.SelectedText.Length)
                        End If
                        rtbSentence.SelectedText = dicts(0).word
                    End If
                Next
                nextCell()
            Else
                MsgBox("Please select Detect Error first.", MsgBoxStyle.Information, "Sample Language Lab")
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Sample Language Lab")
        End Try

    End Sub

    Private Sub BtnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

#End Region

    ''' <summary>
    ''' Only a single selected suggestion fills the replace box; any other selection empties it.
    ''' </summary>
    Private Sub suggestedList_Selected(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles suggestedList.SelectedIndexChanged
        Try
            If suggestedList.SelectedItems.Count = 1 Then
                tbReplaceWith.Text = CStr(suggestedList.SelectedItems(0))
            Else
                tbReplaceWith.Clear()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Sample Language Lab")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the selection that viewSuggestions made with the replace box's text. An empty box
    ''' leaves the word unchanged, dif stays 0 and only the cursor moves.
    ''' </summary>
    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click
        Try
            If Not falsewords Is Nothing Then
                Dim dif As Integer
                If index < falsewords.Length Then
                    If StrComp(tbReplaceWith.Text, "") <> 0 Then
                        dif = tbReplaceWith.TextLength - rtbSentence.SelectedText.Length
                        rtbSentence.SelectionColor = Color.Blue
                        rtbSentence.SelectedText = tbReplaceWith.Text
                    End If

                    falsewords(index).word.state = True
                    index = index + 1
                    ' index has already been incremented, so only the words after the replaced one
                    ' are shifted.
                    If dif <> 0 Then moveStartPosition(index, falsewords, dif)
                    tbReplaceWith.Text = ""
                    If Not viewSuggestions(index, falsewords) Then nextCell()
                Else
                    nextCell()
                End If
            Else
                MsgBox("Please select Detect Error first.", MsgBoxStyle.Information, "Sample Language Lab")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Sample Language Lab")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces every occurrence of the selected word from the current position on with the replace
    ''' box's text, and records the new text in each entry. An empty box just steps index forward by
    ''' one.
    ''' </summary>
    Private Sub BtnChangeAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChangeAll.Click
        Try
            If Not falsewords Is Nothing Then
                Dim dif As Integer
                Dim i As Integer
                Dim word As String = rtbSentence.SelectedText.Trim
                If StrComp(tbReplaceWith.Text, "") <> 0 Then
                    ' dif is computed once from the current selection and reused for every match,
                    ' since each match equals that selected word.
                    dif = tbReplaceWith.TextLength - rtbSentence.SelectedText.Length
                    For i = index To falsewords.Length - 1
                        If (StrComp(falsewords(i).word.Word, word) = 0) Then
                            rtbSentence.SelectionStart = falsewords(i).startRange
                            rtbSentence.SelectionLength = falsewords(i).word.Word.Length
                            rtbSentence.Select()
                            rtbSentence.SelectionColor = Color.Blue
                            rtbSentence.SelectedText = tbReplaceWith.Text
                            falsewords(i).word.Word = tbReplaceWith.Text
                            falsewords(i).word.state = True
                            ' Each replacement shifts only the entries after it, so earlier
                            ' matches in the loop have already moved the later offsets.
                            If dif <> 0 Then moveStartPosition(i + 1, falsewords, dif)
                            If index = i Then index = index + 1
                        End If
                    Next
                Else
                    index = index + 1
                End If
                tbReplaceWith.Text = ""
                If index < falsewords.Length Then
                    If Not viewSuggestions(index, falsewords) Then nextCell()
                Else
                    nextCell()
                End If
            Else
                MsgBox("Please select Detect Error first.", MsgBoxStyle.Information, "Sample Language Lab")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Sample Language Lab")
        End Try
    End Sub
    ''' <summary>
    ''' Skips entries marked True and then selects the next unmarked word in rtbSentence. The
    ''' caller's index advances with it because index is ByRef. The function returns False when
    ''' falsewords is Nothing, index starts out of range or the skip runs off the end, and the
    ''' callers then load the next item.
    ''' </summary>
    Private Function viewSuggestions(ByRef index As Integer, ByVal falsewords() As wordRange) As Boolean
        Try
            If Not falsewords Is Nothing AndAlso index < falsewords.Length AndAlso index >= 0 Then
                While index < falsewords.Length AndAlso falsewords(index).word.state
                    index = index + 1
                End While
                If index < falsewords.Length Then
                    rtbSentence.SelectionStart = falsewords(index).startRange
                    rtbSentence.SelectionLength = falsewords(index).word.Word.Length
                    rtbSentence.Select()
                    suggestedList.Items.Clear()
                    Dim dicts() As KhmerWord
                    If radioChounnat.Checked Then
                        dicts = getSuggestions(falsewords(index), PLCErrorWordDetector.KhDictionary.Chounnat)
                    Else
                        dicts = getSuggestions(falsewords(index), PLCErrorWordDetector.KhDictionary.ChAndRoyal)
                    End If
                    If Not dicts Is Nothing Then
                        Dim i As Integer
                        For i = 0 To dicts.Length - 1
                            suggestedList.Items.Add(dicts(i).word)
                        Next
                        ' The first suggestion is pre-filled so that Change applies it without a
                        ' list selection.
                        tbReplaceWith.Text = dicts(0).word
                    Else
                        tbReplaceWith.Text = ""
                    End If
                End If
                Return index < falsewords.Length
            Else
                Return False
            End If
        Catch ex As Exception
            ' The error is rethrown with the same message, so the calling button's handler shows
            ' it.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds the lookup key with ceGen.generateCE and fetches the words stored under it in the
    ''' chosen dictionary. Empty input or an empty key reaches the end of the function, which
    ''' returns Nothing.
    ''' </summary>
    Public Function getSuggestions(ByVal w As String, Optional ByVal khDict As PLCErrorWordDetector.KhDictionary = PLCErrorWordDetector.KhDictionary.ChAndRoyal) As KhmerWord()
        Try
            If w <> "" AndAlso w <> Nothing Then
                Dim ce As String
                ce = khmerworddetector.ceGen.generateCE(w)
                If StrComp(ce, "") <> 0 AndAlso StrComp(ce, Nothing) <> 0 Then
                    If khDict = KhDictionary.Chounnat Then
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
    ''' Uses the ce key already stored on the segment. Words are fetched only when the dictionary
    ''' reports that the key exists; otherwise Nothing comes back and callers treat the word as
    ''' having no suggestions.
    ''' </summary>
    Public Function getSuggestions(ByVal w As wordRange, Optional ByVal khDict As PLCErrorWordDetector.KhDictionary = PLCErrorWordDetector.KhDictionary.ChAndRoyal) As KhmerWord()
        Try
            If Not w.word.ce Is Nothing Or Not StrComp(w.word.ce, "") = 0 Then
                If khDict = PLCErrorWordDetector.KhDictionary.Chounnat Then
                    If khmerworddetector.dicts.khDictionary.existCEInChounnat(w.word.ce) Then
                        Return khmerworddetector.dicts.khDictionary.getWordsFromChounnat(w.word.ce)
                    End If
                Else
                    If khmerworddetector.dicts.khDictionary.existCEInChAndRoyal(w.word.ce) Then
                        Return khmerworddetector.dicts.khDictionary.getWordsFromChAndRoyal(w.word.ce)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Adds d to the start offset of every entry from index to the end. d is negative when the
    ''' replacement is shorter: offsets 10 and 20 with d = -2 become 8 and 18.
    ''' </summary>
    Private Sub moveStartPosition(ByVal index As Integer, ByRef falsewords() As wordRange, ByVal d As Integer)
        Try
            Dim i As Integer
            For i = index To falsewords.Length - 1
                falsewords(i).startRange = falsewords(i).startRange + d
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Segments the box's text with LongestMatching, choosing the dictionary from DictState rather
    ''' than from the radio buttons. It then rebuilds falsewords and the colored text from scratch.
    ''' </summary>
    Private Sub detecterror()
        Dim goodwordnumber, j As Integer
        Try
            falsewords = Nothing
            finishedParagraph = False
            suggestedList.Items.Clear()
            tbReplaceWith.Clear()

            If DictState Then
                result = khmerworddetector.getBestSegmentations(rtbSentence.Text, PLCErrorWordDetector.KhDictionary.ChAndRoyal, PLCSearchEngine.SegmentationAlgorithm.LongestMatching)
            Else
                result = khmerworddetector.getBestSegmentations(rtbSentence.Text, PLCErrorWordDetector.KhDictionary.Chounnat, PLCSearchEngine.SegmentationAlgorithm.LongestMatching)
            End If

            ' The box is emptied and refilled segment by segment. Each SelectedText assignment
            ' inserts at the caret with the color set just before it, and the caret position
            ' becomes the recorded start of each unknown word.
            rtbSentence.Clear()

            Dim segwrd As PLCErrorWordDetector.SegWord
            For Each segwrd In result
                If segwrd.state = False Then
                    ' The array grows by one per unknown word, so j always equals its current
                    ' length.
                    ReDim Preserve falsewords(j)
                    rtbSentence.SelectionColor = Color.Red
                    falsewords(j).startRange = rtbSentence.SelectionStart
                    falsewords(j).word = segwrd
                    j = j + 1
                    rtbSentence.SelectedText = segwrd.Word
                Else
                    goodwordnumber = goodwordnumber + 1
                    ' Segments with no tag (Nothing or empty) are drawn black, and tagged ones
                    ' gray.
                    If StrComp(segwrd.tag, Nothing) = 0 Then rtbSentence.SelectionColor = Color.Black Else rtbSentence.SelectionColor = Color.Gray
                    rtbSentence.SelectedText = segwrd.Word
                End If
            Next
            If Not result Is Nothing Then
                ' The count covers every segment, unknown words included.
                lbl.Text = "Word count : " & result.Count & IIf(result.Count > 1, " words", " word")
            Else
                lbl.Text = "Word count : " & "0 word"
            End If
            index = 0
            result = Nothing
            ' Every new entry has state False, so no skipping happens and the shown word matches
            ' index 0.
            viewSuggestions(0, falsewords)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Sample Language Lab")
        End Try
    End Sub
    ''' <summary>
    ''' The Static i starts at 1 to match the 1-based Collection and the item Load showed first. It
    ''' survives between calls and always names the item currently in the box. The collection is
    ''' fetched again on every call.
    ''' </summary>
    Private Function nextCell()
        Static i As Integer = 1
        Dim result As Collection
        Dim words As WordAdd
        Dim ws As Excel.Worksheet = getSheet()
        Try
            result = getArrayofString()
            If Not result Is Nothing Then
                If i <= result.Count() Then
                    words = result(i)
                    ' The flag passed to writeToExcel is True only when the address's first four
                    ' characters are in this fixed list. An address shorter than four characters
                    ' raises an exception that the Catch reports.
                    If words.pAdd.Substring(0, 4) = "Word" Or words.pAdd.Substring(0, 4) = "Text" _
                        Or words.pAdd.Substring(0, 4) = "Rect" Or words.pAdd.Substring(0, 4) = "Oval" _
                        Or words.pAdd.Substring(0, 4) = "Auto" Or words.pAdd.Substring(0, 4) = "Comm" Then
                        writeToExcel(rtbSentence.Text, words.pAdd, True)
                    Else
                        writeToExcel(rtbSentence.Text, words.pAdd, False)
                    End If
                End If
                If i < result.Count() Then
                    words = result.Item(i + 1)
                    rtbSentence.Text = words.pWord
                    detecterror()
                    ' Addresses that begin with "$" are selected as ranges; anything else is
                    ' looked up as a shape name.
                    If words.pAdd.Substring(0, 1) = "$" Then
                        ws.Range(words.pAdd).Select()
                    Else
                        ws.Shapes.Item(words.pAdd).Select()
                    End If
                Else
                    ' End stops the whole process, so i is never incremented past the last item.
                    MsgBox("The spelling check is completed for the entire sheet.", MsgBoxStyle.Information, "Sample Language Lab")
                    End
                End If
                i = i + 1
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Sample Language Lab")
        End Try
    End Function

    ''' <summary>
    ''' Reads the config file relative to the current directory and takes its fifth CR-separated
    ''' entry. A missing file, fewer than five entries or a non-numeric value all show the
    ''' missing-file message and end the process.
    ''' </summary>
    Private Sub getDictType()
        Dim sr As StreamReader
        Try
            sr = File.OpenText("./Config file/ExcelSetting.dat")
            Dim s As String = sr.ReadToEnd()
            Dim r() As String = s.Split(vbCr)
            If CDbl(r(4)) = 1 Then     ' if dict = 1 the Dictstate is True else the DictState is False
                DictState = True
            Else
                DictState = False
            End If
            r = Nothing
            sr.Close()
        Catch ex As Exception
            MsgBox("The file < " + Directory.GetCurrentDirectory + "\Config file\ExcelSetting.dat > is missing. " + vbCrLf + "Please check for the file again.", MsgBoxStyle.Exclamation, "Sample Language Lab")
            If Not sr Is Nothing Then sr.Close()
            End
        End Try
    End Sub

    ''' <summary>
    ''' A failure to create the detector ends the process, since nothing else can run without it.
    ''' </summary>
    Private Sub khSpellCheck_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            khmerworddetector = New ErrorWordDetector(PLCSearchEngine.SegmentationAlgorithm.LongestMatching)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf + "Exception Source : " + ex.Source, MsgBoxStyle.Critical, "Sample Language Lab")
            End
        End Try
        Try
            getDictType()
            ' The radio buttons are set from the same flag that detecterror uses, so suggestions
            ' and segmentation draw on the same dictionary. Panel1 is hidden, so only this code
            ' sets them.
            If DictState Then
                radioPLC.Checked = True
                lbDictionary.Text = "The Spell checker application is using the PLC Dictionary"
            Else
                radioChounnat.Checked = True
                lbDictionary.Text = "The Spell checker application is using the Chuon Nath Dictionary"
            End If

            ' Item 1 is shown here, and nextCell continues from item 2 onward.
            Dim result As Collection = getDataFromExcel(khmerworddetector, DictState)
            If result.Count > 0 Then
                Dim words As WordAdd = result(1)

                rtbSentence.Text = words.pWord
                detecterror()
                Dim ws As Excel.Worksheet = getSheet()
                ' Pending window messages are processed before Excel is asked to move its
                ' selection.
                System.Windows.Forms.Application.DoEvents()
                If words.pAdd.Substring(0, 1) = "$" Then
                    ws.Range(words.pAdd).Select()
                Else
                    ws.Shapes.Item(words.pAdd).Select()
                End If
            Else
                MsgBox("The spelling check is complete for the entire sheet.", MsgBoxStyle.Information, "Sample Language Lab")
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox("Excel application Error!", MsgBoxStyle.Critical, "Sample Language Lab")
            End      'The application crashed so we immediately terminate it using the End command
        End Try
    End Sub
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub
End Class
