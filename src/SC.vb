''' <summary>
''' Pairs a sector number with a list of crossings, each holding an integer reference plus entry and
''' exit times that start at zero.
''' </summary>
Class SC
    Public Sector As UInt32 = 0
    Public Crossings As New List(Of Crossing)
    Public Class Crossing
        Public FPRef As Integer
        Public Time_Entry As UInt32 = 0
        Public Time_Exit As UInt32 = 0
        Public Sub New(ByVal nFPRef As Integer)
            FPRef = nFPRef
        End Sub
    End Class
End Class
