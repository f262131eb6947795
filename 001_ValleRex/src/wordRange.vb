''' <summary>
''' An unknown word and the offset where it starts in the checked text. Value type, so assigning
''' or passing it copies both fields. Part 005 compiles this file too.
''' </summary>
Public Structure wordRange
    Public word As PLCErrorWordDetector.SegWord
    Public startRange As Integer
End Structure
