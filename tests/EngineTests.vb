Imports PLCErrorWordDetector
Imports PLCSearchEngine

''' <summary>
''' The rules of the Khmer engine, through the PLC build (the TALRITEC build is the same source).
''' </summary>
Public Class EngineTests
    Private ReadOnly detector As New ErrorWordDetector()

    ''' <summary>
    ''' Each SegWord as "word|state|tag|ce".
    ''' </summary>
    Private Function Cut(ByVal text As String, Optional ByVal dictionary As KhDictionary = KhDictionary.Chounnat, Optional ByVal algorithm As SegmentationAlgorithm? = Nothing, Optional ByVal by As ErrorWordDetector = Nothing) As String()
        Dim words = If(by, detector).getBestSegmentations(text, dictionary, algorithm).Cast(Of SegWord)()
        Assert.Equal(text, String.Concat(words.Select(Function(w) w.Word)))
        Return words.Select(Function(w) w.Word & "|" & w.state & "|" & w.tag & "|" & w.ce).ToArray()
    End Function

    <Fact> Public Sub AMatchNeverEndsInsideACluster()
        ' ស is a word, but here it is the base of the cluster សា, which no word covers.
        Assert.Equal({"សា|False||ស"}, Cut("សា"))
        ' ស្រី: the coeng and the subscript belong to the cluster of ស.
        Assert.Equal({"ស្រី|True||"}, Cut("ស្រី"))
    End Sub

    <Fact> Public Sub TheTwoAlgorithmsCutDifferently()
        ' Longest takes សភា and leaves សា unknown; maximal finds ស + ភាសា with nothing unknown.
        Assert.Equal({"សភា|True||", "សា|False||ស"}, Cut("សភាសា", algorithm:=SegmentationAlgorithm.LongestMatching))
        Assert.Equal({"ស|True||", "ភាសា|True||"}, Cut("សភាសា", algorithm:=SegmentationAlgorithm.MaximalMatching))
        Assert.Equal(SegmentationAlgorithm.MaximalMatching, SegmentationAlgorithm.ONE_BEST)
    End Sub

    <Fact> Public Sub WithoutAnAlgorithmTheOneGivenToNewCuts()
        Dim longest As New ErrorWordDetector(SegmentationAlgorithm.LongestMatching)
        Assert.Equal({"សភា|True||", "សា|False||ស"}, Cut("សភាសា", by:=longest))
        Assert.Equal({"ស|True||", "ភាសា|True||"}, Cut("សភាសា"))
    End Sub

    <Fact> Public Sub UnknownClustersSideBySideMakeOneWordWithItsKey()
        Assert.Equal({"ក្សយ|False||កសយ", "ទៅ|True||"}, Cut("ក្សយទៅ"))
    End Sub

    <Fact> Public Sub OtherRunsAreTaggedByKind()
        Assert.Equal({"ខ្ញុំ|True||", "  |True|space|", "12១|True|number|", ChrW(&H200B) & "|True|zwsp|",
                      "abc|True|foreign|", "។|True|punctuation|"}, Cut("ខ្ញុំ  12១" & ChrW(&H200B) & "abc។"))
    End Sub

    <Fact> Public Sub AWordTypedOutOfOrderHasTheKeyOfTheRightWord()
        Dim key As String = detector.ceGen.generateCE("ខ្ញំុ")
        Assert.Equal(detector.ceGen.generateCE("ខ្ញុំ"), key)
        Assert.Equal({"ខ្ញុំ"}, detector.dicts.khDictionary.getWordsFromChounnat(key).Select(Function(w) w.word))
        Assert.True(detector.dicts.khDictionary.existCEInChounnat(key))
        Assert.Null(detector.dicts.khDictionary.getWordsFromChounnat("កសយ"))
        Assert.False(detector.dicts.khDictionary.existCEInChAndRoyal("កសយ"))
    End Sub

    <Fact> Public Sub ChAndRoyalAddsWordsToChuonNath()
        Assert.Equal({"កុំ|True||", "ព្យូទ័រ|False||ពយទរ"}, Cut("កុំព្យូទ័រ", KhDictionary.CHOUNNATH))
        Assert.Equal({"កុំព្យូទ័រ|True||"}, Cut("កុំព្យូទ័រ", KhDictionary.PLC))
        Dim key As String = detector.ceGen.generateCE("កុំព្យូទ័រ")
        Assert.Null(detector.dicts.khDictionary.getWordsFromChounnat(key))
        Assert.Equal({"កុំព្យូទ័រ"}, detector.dicts.khDictionary.getWordsFromChAndRoyal(key).Select(Function(w) w.word))
        ' Words of both lists are in ChAndRoyal.
        Assert.True(detector.dicts.khDictionary.existCEInChAndRoyal(detector.ceGen.generateCE("ខ្ញុំ")))
    End Sub

    <Fact> Public Sub AMissingDictionaryMakesNewThrow()
        Dim file As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ChAndRoyal.txt")
        IO.File.Move(file, file & ".away")
        Try
            Assert.Throws(Of IO.FileNotFoundException)(Function() New ErrorWordDetector())
        Finally
            IO.File.Move(file & ".away", file)
        End Try
    End Sub
End Class
