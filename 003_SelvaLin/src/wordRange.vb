''' <summary>
''' Value type, so assignments copy; Dim fields here are Public.
''' </summary>
Public Structure wordRange
    Dim word As TALRITECErrorWordDetector.SegWord
    Dim startRange As Integer
End Structure
