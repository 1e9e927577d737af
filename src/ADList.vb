''' <summary>
''' ADListItem holds one entry: origin and destination ICAO and IATA codes with standard and summer
''' UTC offsets, Repeat, DepTime, Duration, FN, Reg, and two seven-element arrays, DOW and FPIndex,
''' which the constructor fills with False and -1. ADList keeps the FPIndex array it is given as a
''' shared reference rather than a copy, and ToString returns ADData as the object's display text.
''' </summary>
Public Class ADListItem
    Public Orig_ICAO As String = ""
    Public Orig_IATA As String = ""
    Public Orig_UTCOffset_Std As Integer = 0
    Public Orig_UTCOffset_Sum As Integer = 0
    Public Repeat As Integer = 0
    Public DepTime As Integer = 0
    Public Dest_ICAO As String = ""
    Public Dest_IATA As String = ""
    Public Dest_HasUTCOffset As Boolean = False
    Public Dest_UTCOffset_Std As Integer = 0
    Public Dest_UTCOffset_Sum As Integer = 0
    Public Duration As Integer = 0
    Public FN As Integer = 0
    Public Reg As String = ""
    Public DOW(6) As Boolean
    Public FPIndex(6) As Integer

    Sub New()
        For n = 0 To UBound(DOW)
            DOW(n) = False
        Next n
        For n = 0 To UBound(FPIndex)
            FPIndex(n) = -1
        Next n
    End Sub
End Class
Public Class ADList
    Public FPIndex(6) As Integer
    Public ADData As String

    Sub New(ByVal FPIndices() As Integer, ByRef sData As String)
        FPIndex = FPIndices
        ADData = sData
    End Sub
    Public Overrides Function ToString() As String
        Return ADData
    End Function

End Class
