''' <summary>Compares on ACFileItems Title property.</summary>
Friend Class Compare_ACFileitem : Implements IComparer(Of ACFileItem)

  Public Function Compare(ByVal x As ACFileItem, ByVal y As ACFileItem) As Integer Implements System.Collections.Generic.IComparer(Of ACFileItem).Compare
    ' Culture-sensitive ordering. A Nothing x.Title would throw here, which the empty default on
    ' Title avoids.
    Return x.Title.CompareTo(y.Title)
  End Function

End Class

''' <summary>A single ZIP file in one of aircraft folders</summary>
Friend Class ACFileItem
  Public Title As String = ""
  Public Cruise As Integer = 0
  Public Folder As String = ""

  Public Overrides Function ToString() As String
    ' Cruise 450 gives "Title (450 kts) - Folder".
    Return Title & " (" & Cruise.ToString & " kts) - " & Folder
  End Function

End Class
