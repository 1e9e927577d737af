''' <summary>Compares on MissingAC's RefNo property.</summary>
Friend Class Compare_MissingAC_RefNo : Implements IComparer(Of MissingAC)

  Public Function Compare(ByVal x As MissingAC, ByVal y As MissingAC) As Integer Implements System.Collections.Generic.IComparer(Of MissingAC).Compare
    ' Integer.CompareTo sorts ascending and avoids the overflow that subtracting large or negative
    ' RefNo values could cause.
    Return x.RefNo.CompareTo(y.RefNo)
  End Function

End Class

''' <summary>A class of aircraft missing from our installation</summary>
''' <remarks>We need these properties for downloading (from website
''' DOWNLOAD key) and for installing (from website and/or repaints (HOW).
''' Missing ACs are contained in required.# or repaint.# files.
''' </remarks>
Friend Class MissingAC
  Public Title As String = ""
  Public ArchiveName As String = ""
  Public URL As String = ""
  Public RefNo As Integer = 0
  Public GetFrom As String = ""
  Public TitleInArchive As String = ""
  Public Index As Integer = -1
  Public Cruise As Integer = 0
  Public FltSimFile As String = "[fltsim.x].txt"
  Public RegNos As String = ""
  Public NotValidZip As Boolean = False
  Public ArchiveAvailable As Boolean = False
  Public RepaintAvailable As Boolean = False

  Public Overrides Function ToString() As String
    ' RefNo 12 with Title "X" gives "AC#12, X". A fresh instance shows "AC#0, ".
    Return "AC#" & RefNo.ToString & ", " & Title
  End Function

End Class
