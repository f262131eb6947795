' The error-detecting side of the Khmer engine: segmentation into known, unknown and tagged words,
' the words' keys and the two dictionaries. The same file builds the PLC and, with the compile
' constant TALRITEC, the TALRITEC names.
#If TALRITEC Then
Imports TALRITECSearchEngine
#Else
Imports PLCSearchEngine
#End If

#If TALRITEC Then
Namespace TALRITECErrorWordDetector
#Else
Namespace PLCErrorWordDetector
#End If

    ''' <summary>
    ''' Chounnat holds the Chuon Nath words; ChAndRoyal holds them and the words that it adds.
    ''' </summary>
    Public Enum KhDictionary
        Chounnat
        ChAndRoyal
#If TALRITEC Then
        Chuonnat = Chounnat
        TALRITECDict = ChAndRoyal
#Else
        CHOUNNATH = Chounnat
        PLC = ChAndRoyal
#End If
    End Enum

    ''' <summary>
    ''' One piece of a segmented text. A dictionary word has state True and no tag; a run that is
    ''' not Khmer letters has state True and a tag naming its kind; an unknown run has state False
    ''' and its key in ce.
    ''' </summary>
    Public Class SegWord
        Public Word As String
        Public state As Boolean
        Public tag As String
        Public ce As String
    End Class

    Public Class ErrorWordDetector
        Private ReadOnly algorithm As SegmentationAlgorithm
        Public ReadOnly ceGen As New CEGenerator
        ''' <summary>
        ''' Loaded when the detector is made; a missing dictionary file makes New throw.
        ''' </summary>
        Public ReadOnly dicts As New Dictionaries

        Public Sub New(Optional ByVal algorithm As SegmentationAlgorithm = SegmentationAlgorithm.ONE_BEST)
            Me.algorithm = algorithm
        End Sub

        ''' <summary>
        ''' Cuts the text into SegWords whose Word values joined give back the text. Clusters that no
        ''' word covers, side by side, make one unknown SegWord.
        ''' </summary>
        Public Function getBestSegmentations(ByVal text As String, ByVal dictionary As KhDictionary, Optional ByVal algorithm As SegmentationAlgorithm? = Nothing) As Collection
            Dim words As WordList = dicts.khDictionary.ListOf(dictionary)
            Dim cut As SegmentationAlgorithm = If(algorithm, Me.algorithm)
            Dim segments As New Collection
            Dim clusters As New List(Of String)
            For Each piece As Piece In Segmenter.Split(text)
                If piece.Kind Is Nothing Then
                    clusters.Add(piece.Text)
                Else
                    AddWords(segments, clusters, words, cut)
                    segments.Add(New SegWord With {.Word = piece.Text, .state = True, .tag = piece.Kind})
                End If
            Next
            AddWords(segments, clusters, words, cut)
            Return segments
        End Function

        ''' <summary>
        ''' Adds the words of a run of clusters, and empties the run.
        ''' </summary>
        Private Sub AddWords(ByVal segments As Collection, ByVal clusters As List(Of String), ByVal words As WordList, ByVal algorithm As SegmentationAlgorithm)
            Dim i As Integer = 0
            Dim unknown As String = ""
            For Each length As Integer In Segmenter.Cut(clusters, AddressOf words.Contains, words.Longest, algorithm)
                If length = 0 Then
                    unknown &= clusters(i)
                    i += 1
                Else
                    AddUnknown(segments, unknown)
                    segments.Add(New SegWord With {.Word = String.Concat(clusters.GetRange(i, length)), .state = True})
                    i += length
                End If
            Next
            AddUnknown(segments, unknown)
            clusters.Clear()
        End Sub

        Private Sub AddUnknown(ByVal segments As Collection, ByRef unknown As String)
            If unknown = "" Then Return
            segments.Add(New SegWord With {.Word = unknown, .state = False, .ce = ceGen.generateCE(unknown)})
            unknown = ""
        End Sub
    End Class

    Public Class CEGenerator
        ''' <summary>
        ''' A word's key: its consonants and independent vowels in order, without dependent vowels,
        ''' signs and coeng, so a word typed with its vowel or sign out of order has the key of the
        ''' right word.
        ''' </summary>
        Public Function generateCE(ByVal word As String) As String
            Dim key As New System.Text.StringBuilder
            For Each c As Char In word
                If Segmenter.IsBase(c) Then key.Append(c)
            Next
            Return key.ToString()
        End Function
    End Class

    Public Class Dictionaries
        Public ReadOnly khDictionary As New KhmerDictionary
    End Class

    ''' <summary>
    ''' The two dictionaries, read from the files beside the program.
    ''' </summary>
    Public Class KhmerDictionary
        Private ReadOnly chounnat As New WordList("Chounnat.txt", Nothing)
        Private ReadOnly chAndRoyal As New WordList("ChAndRoyal.txt", chounnat)

        Friend Function ListOf(ByVal dictionary As KhDictionary) As WordList
            Return If(dictionary = KhDictionary.Chounnat, chounnat, chAndRoyal)
        End Function

        Public Function getWordsFromChounnat(ByVal ce As String) As KhmerWord()
            Return chounnat.WordsOf(ce)
        End Function

        Public Function getWordsFromChAndRoyal(ByVal ce As String) As KhmerWord()
            Return chAndRoyal.WordsOf(ce)
        End Function

        Public Function existCEInChounnat(ByVal ce As String) As Boolean
            Return chounnat.HasKey(ce)
        End Function

        Public Function existCEInChAndRoyal(ByVal ce As String) As Boolean
            Return chAndRoyal.HasKey(ce)
        End Function
    End Class

    ''' <summary>
    ''' The words of one dictionary, each also filed under its key.
    ''' </summary>
    Friend Class WordList
        Private ReadOnly words As New HashSet(Of String)
        Private ReadOnly byKey As New Dictionary(Of String, List(Of String))
        Friend Longest As Integer

        ''' <summary>
        ''' Reads a UTF-8 file of one word a line from the program's folder, after the words of the
        ''' list that it adds to, if any.
        ''' </summary>
        Friend Sub New(ByVal fileName As String, ByVal addsTo As WordList)
            Dim lines As New List(Of String)
            If addsTo IsNot Nothing Then lines.AddRange(addsTo.words)
            lines.AddRange(IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName), System.Text.Encoding.UTF8))
            Dim keys As New CEGenerator
            For Each line As String In lines
                Dim word As String = line.Trim()
                If word = "" OrElse Not words.Add(word) Then Continue For
                Longest = Math.Max(Longest, word.Length)
                Dim key As String = keys.generateCE(word)
                If Not byKey.ContainsKey(key) Then byKey(key) = New List(Of String)
                byKey(key).Add(word)
            Next
        End Sub

        Friend Function Contains(ByVal word As String) As Boolean
            Return words.Contains(word)
        End Function

        Friend Function HasKey(ByVal ce As String) As Boolean
            Return ce IsNot Nothing AndAlso byKey.ContainsKey(ce)
        End Function

        ''' <summary>
        ''' The words filed under the key, Nothing when there are none.
        ''' </summary>
        Friend Function WordsOf(ByVal ce As String) As KhmerWord()
            Dim list As List(Of String) = Nothing
            If ce Is Nothing OrElse Not byKey.TryGetValue(ce, list) Then Return Nothing
            Return list.Select(Function(w) New KhmerWord With {.word = w}).ToArray()
        End Function
    End Class
End Namespace
