''' <summary>
''' Holds a field number, display name and numeric flag; ToString returns the name, which list
''' controls display.
''' </summary>
Public Class FindInFP
    Public Field As Integer
    Public Name As String
    Public Numeric As Boolean

    Public Sub New(nField As Integer,
                   sName As String,
                   bNumeric As Boolean)

        Field = nField
        Name = sName
        Numeric = bNumeric
    End Sub

    Public Overrides Function ToString() As String

        Return Name
    End Function
End Class
