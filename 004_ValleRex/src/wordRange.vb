Imports TALRITECErrorWordDetector

''' <summary>
''' Value type, so assigning or passing it copies both fields.
''' </summary>
Public Structure wordRange
    Public word As SegWord
    ''' <summary>
    ''' Defaults to zero when never set.
    ''' </summary>
    Public startRange As Integer
End Structure
