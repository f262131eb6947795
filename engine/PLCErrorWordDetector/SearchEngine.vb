' The search side of the Khmer engine: it cuts text into Khmer clusters and runs of other
' characters, and cuts a run of clusters into dictionary words. The same file builds the PLC and,
' with the compile constant TALRITEC, the TALRITEC names.
#If TALRITEC Then
Namespace TALRITECSearchEngine
#Else
Namespace PLCSearchEngine
#End If

    ''' <summary>
    ''' How a run of Khmer clusters is cut into words.
    ''' </summary>
    Public Enum SegmentationAlgorithm
        ''' <summary>At each place, the longest dictionary word.</summary>
        LongestMatching
        ''' <summary>The cut with the fewest unknown clusters, then the fewest words.</summary>
        MaximalMatching
        ONE_BEST = MaximalMatching
    End Enum

    ''' <summary>
    ''' A dictionary word, as the suggestion lists hand it out.
    ''' </summary>
    Public Class KhmerWord
        Public word As String
    End Class

    ''' <summary>
    ''' A piece of text: a Khmer cluster (Kind Nothing), or a run of characters of one other kind.
    ''' </summary>
    Friend Class Piece
        Public Text As String
        Public Kind As String
    End Class

    Friend Module Segmenter
        Private Const Coeng As Char = ChrW(&H17D2)

        ''' <summary>
        ''' A consonant or an independent vowel: the letters that a cluster starts with and that a
        ''' word's key keeps.
        ''' </summary>
        Friend Function IsBase(ByVal c As Char) As Boolean
            Return c >= ChrW(&H1780) AndAlso c <= ChrW(&H17B3)
        End Function

        ''' <summary>
        ''' A dependent vowel, a sign or the coeng: what follows a base inside its cluster.
        ''' </summary>
        Private Function IsMark(ByVal c As Char) As Boolean
            Return (c >= ChrW(&H17B4) AndAlso c <= ChrW(&H17D3)) OrElse c = ChrW(&H17DD)
        End Function

        ''' <summary>
        ''' The tag of a character that is not a Khmer letter.
        ''' </summary>
        Private Function KindOf(ByVal c As Char) As String
            If c = ChrW(&H200B) Then Return "zwsp"
            If Char.IsWhiteSpace(c) Then Return "space"
            If Char.IsNumber(c) Then Return "number"
            ' The repetition sign lek too is a modifier letter, but it stands where punctuation does.
            If Char.IsPunctuation(c) OrElse Char.IsSymbol(c) OrElse c = ChrW(&H17D7) Then Return "punctuation"
            Return "foreign"
        End Function

        ''' <summary>
        ''' Cuts text into clusters, each a base with the coeng + subscript letters, vowels and signs
        ''' that follow it, and runs of one kind of other character. The pieces joined give the text.
        ''' </summary>
        Friend Function Split(ByVal text As String) As List(Of Piece)
            Dim pieces As New List(Of Piece)
            Dim i As Integer = 0
            While i < text.Length
                Dim start As Integer = i
                Dim kind As String = Nothing
                If IsBase(text(i)) OrElse IsMark(text(i)) Then
                    i += 1
                    While i < text.Length AndAlso (IsMark(text(i)) OrElse (text(i - 1) = Coeng AndAlso IsBase(text(i))))
                        i += 1
                    End While
                Else
                    kind = KindOf(text(i))
                    i += 1
                    While i < text.Length AndAlso Not IsBase(text(i)) AndAlso Not IsMark(text(i)) AndAlso KindOf(text(i)) = kind
                        i += 1
                    End While
                End If
                pieces.Add(New Piece With {.Text = text.Substring(start, i - start), .Kind = kind})
            End While
            Return pieces
        End Function

        ''' <summary>
        ''' Cuts a run of clusters into words. Each number is how many clusters the next word takes,
        ''' or 0 for a single cluster that no word covers. longest is the length of the longest word.
        ''' </summary>
        Friend Function Cut(ByVal clusters As List(Of String), ByVal isWord As Func(Of String, Boolean), ByVal longest As Integer, ByVal algorithm As SegmentationAlgorithm) As List(Of Integer)
            Dim n As Integer = clusters.Count
            Dim cuts As New List(Of Integer)
            If algorithm = SegmentationAlgorithm.LongestMatching Then
                Dim i As Integer = 0
                While i < n
                    Dim length As Integer = 0
                    Dim text As String = ""
                    For j As Integer = i + 1 To n
                        text &= clusters(j - 1)
                        If text.Length > longest Then Exit For
                        If isWord(text) Then length = j - i
                    Next
                    cuts.Add(length)
                    i += Math.Max(length, 1)
                End While
                Return cuts
            End If

            ' Best cut of the clusters from i on, when the cluster before i was unknown (p = 1) or
            ' not (p = 0): unknown clusters first, then words, where unknown clusters side by side
            ' count as one word. The best word at i is the same for both; among equals the longer.
            Dim unknowns(n, 1), words(n, 1), choice(n, 1) As Integer
            For i As Integer = n - 1 To 0 Step -1
                Dim word As Integer = 0
                Dim text As String = ""
                For j As Integer = i + 1 To n
                    text &= clusters(j - 1)
                    If text.Length > longest Then Exit For
                    If isWord(text) AndAlso (word = 0 OrElse unknowns(j, 0) < unknowns(i + word, 0) OrElse
                            (unknowns(j, 0) = unknowns(i + word, 0) AndAlso words(j, 0) <= words(i + word, 0))) Then word = j - i
                Next
                For p As Integer = 0 To 1
                    unknowns(i, p) = unknowns(i + 1, 1) + 1
                    words(i, p) = words(i + 1, 1) + 1 - p
                    If word > 0 AndAlso (unknowns(i + word, 0) < unknowns(i, p) OrElse
                            (unknowns(i + word, 0) = unknowns(i, p) AndAlso words(i + word, 0) + 1 <= words(i, p))) Then
                        unknowns(i, p) = unknowns(i + word, 0)
                        words(i, p) = words(i + word, 0) + 1
                        choice(i, p) = word
                    End If
                Next
            Next
            Dim k As Integer = 0
            Dim previous As Integer = 0
            While k < n
                Dim length As Integer = choice(k, previous)
                cuts.Add(length)
                previous = If(length = 0, 1, 0)
                k += Math.Max(length, 1)
            End While
            Return cuts
        End Function
    End Module
End Namespace
