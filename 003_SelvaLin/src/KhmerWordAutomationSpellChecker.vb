''' <summary>
''' Keeps a cursor over the document's words and one pending correction. GetKhmerWord is the entry
''' point, and each step first writes back the previous correction through replace.
''' </summary>
Public Class KhmerWordAutomationSpellChecker
    Private WApp As Microsoft.Office.Interop.Word.Application
    Private WDoc As Microsoft.Office.Interop.Word.Document
    Private WSentence As Microsoft.Office.Interop.Word.Sentences
    Private WSelection As Microsoft.Office.Interop.Word.Selection
    Private WRange As Microsoft.Office.Interop.Word.Range
    Private WordObj As New Object
    ''' <summary>
    ''' One-based position of the current word within the current word collection; zero means no
    ''' word has been taken yet.
    ''' </summary>
    Private Index As Integer = 0
    Private ParaIndex As Integer = 1
    Private WordRange As New KhmerSentence
    ''' <summary>
    ''' Bounds of the word last handed out; -1 in both means no correction is pending. A caller sets
    ''' ReplaceText to the correction before asking for the next word.
    ''' </summary>
    Public StartRange As Integer = -1
    Public StopRange As Integer = -1
    Public ReplaceText As String
    Public WordApplication As Boolean
    ''' <summary>
    ''' Bounds of the word last rewritten, used by SelectWordWhenClose.
    ''' </summary>
    Private StartRangeForClose As Integer
    Private StopRangeForClose As Integer
    Public Sub New()
        Try


            ' GetObject with no path attaches to a running Word. If none is open, it throws,
            ' WordApplication stays False, and WApp is left unset for the other methods.
            WApp = GetObject(, "Word.Application")
            WDoc = WApp.ActiveDocument
            WRange = WDoc.Range
            ParaIndex = 1
            Index = 0
            WordApplication = True
        Catch ex As Exception
            WordApplication = False
            MsgBox("Please open Word Application.", vbCritical + vbOKOnly, "Example Language Lab")
        End Try
    End Sub
    Public Function GetKhmerWord() As String


        ' A non-empty selection means only the selected words are checked; otherwise the walk goes
        ' paragraph by paragraph.
        If WApp.Selection.End - WApp.Selection.Start > 0 Then
            Return KhmerSelection()
        Else
            Return GetWord()
        End If

    End Function
    Public Function KhmerSelection() As String

        Try
            WSelection = WApp.Selection
            Return [Next](WSelection.Words)

        Catch ex As Exception
            MsgBox(ex.Message, vbCritical + vbOKOnly, "Example Language Lab")
        End Try
    End Function
    Public Function [Next](ByVal KhmerWords As Microsoft.Office.Interop.Word.Words) As String

        Try
            ' Writes back the correction for the word returned last time, before Index moves on.
            Replace()

            If Index < KhmerWords.Count Then
                ' Words is one-based, so Index is raised before use; words starting with a
                ' control-category character, such as paragraph marks, are passed over.
                Index += 1
                For j As Integer = Index To KhmerWords.Count - 1
                    If Char.GetUnicodeCategory(KhmerWords.Item(j).Text(0)) = Globalization.UnicodeCategory.Control And Index < KhmerWords.Count Then
                        Index += 1
                    Else
                        Exit For
                    End If
                Next
                If Not IsNothing(KhmerWords.Item(Index).Text) Then

                    ReplaceText = KhmerWords.Item(Index).Text
                    StartRange = KhmerWords.Item(Index).Start
                    StopRange = KhmerWords.Item(Index).End
                    Return KhmerWords.Item(Index).Text
                End If
            Else
                ' Pinning Index at Count keeps later calls in this branch, so each one repeats the
                ' completion message and returns Nothing.
                Index = KhmerWords.Count
                MsgBox("The Khmer spelling check is complete.", vbOKOnly + vbInformation, "Example Language Lab")
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbCritical + vbOKOnly, "Example Language Lab")
        End Try
    End Function
    Public Sub [Resume]()
        ParaIndex = 1
        Index = 0
        ' Restarts from the first paragraph; the -1 bounds drop any pending correction.
        WSelection = WApp.Selection
        StartRange = -1
        StopRange = -1
    End Sub
    Public Function Replace() As String

        Dim WordsObject
        Dim EndRange As Integer
        Dim StartR As Integer
        Try
            If WApp.Selection.End - WApp.Selection.Start > 0 Then
                WordsObject = WSelection
            Else
                WordsObject = WDoc.Paragraphs.Item(ParaIndex).Range
            End If

            ' Rewrites only a word still at its recorded start and end whose text differs from
            ' ReplaceText.
            If StartRange <> -1 And StopRange <> -1 Then
                EndRange = WordsObject.End
                StartR = WordsObject.Start
                If (StartRange = WordsObject.Words.Item(Index).Start) And (StopRange = WordsObject.Words.Item(Index).End) And (WordsObject.Words.Item(Index).text <> ReplaceText) Then
                    If WordsObject.Words.Item(Index).Text.Chars(0).GetUnicodeCategory(WordsObject.Words.Item(Index).Text.Chars(0)) <> Globalization.UnicodeCategory.Control Then
                        WordsObject.Words.Item(Index).SetRange(StartRange, StopRange)
                        WordsObject.Words.Item(Index).Text = ReplaceText
                        StartRangeForClose = WordsObject.Words.Item(Index).Start
                        StopRangeForClose = WordsObject.Words.Item(Index).End
                    End If
                End If

                ' Stretches the container by the word's length change. Example: the container ends
                ' at 40 and word 10–15 becomes 10–18, so the new end is 40 + (18 - 15) = 43.
                WordsObject.SetRange(StartR, EndRange + (WordsObject.Words.Item(Index).End - StopRange))
                StartRange = -1
                StopRange = -1
                WordsObject = Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbCritical + vbOKOnly, "Example Language Lab")
        End Try
    End Function
    Public Sub SelectWordWhenClose()
        Try
            WSelection = WApp.Selection
            ' With no word rewritten, the selection goes to the zero defaults; errors are
            ' swallowed.
            WSelection.SetRange(StartRangeForClose, StopRangeForClose)
            WSelection.Select()
        Catch
        End Try
    End Sub
    Public Function GetWord() As String
        On Error Resume Next
        Replace()
        While True
            If ParaIndex <= WDoc.Paragraphs.Count Then
                If Index <= WDoc.Paragraphs.Item(ParaIndex).Range.Words.Count Then
                    Index += 1
                    For i As Integer = 0 To WDoc.Paragraphs.Item(ParaIndex).Range.Words.Count
                        With WDoc.Paragraphs.Item(ParaIndex).Range.Words
                            ' Returns the paragraph's next word whose first character is a letter,
                            ' recording its bounds for the next replace.
                            If Index <= .Count AndAlso .Item(Index).Text.Length > 0 AndAlso Char.IsLetter(.Item(Index).Text(0)) Then
                                ReplaceText = .Item(Index).Text
                                StartRange = .Item(Index).Start
                                StopRange = .Item(Index).End
                                Return .Item(Index).Text
                            Else
                                Index += 1
                                If Index > WDoc.Paragraphs.Item(ParaIndex).Range.Words.Count Then
                                    ParaIndex += 1
                                    ' Resetting Index and jumping to the label at the end of the
                                    ' While body restarts the search on the next paragraph.
                                    Index = 0
                                    GoTo NextParagraph
                                End If
                            End If

                        End With
                    Next
                Else
                    ParaIndex += 1
                    Index = 0
                End If

            Else
                ' Past the last paragraph, the message is shown and End stops the whole program.
                ParaIndex = WDoc.Paragraphs.Count
                MsgBox("Khmer spelling check completed.", vbOKOnly + vbInformation, "Example Language Lab")
                End
            End If
            ' Paths that fall through here leave the loop, and the function returns Nothing.
            Exit While
NextParagraph:
        End While
    End Function

End Class
