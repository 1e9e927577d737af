''' <summary>
''' General helpers used throughout the program: number conversion, paths and files, cfg/ini text
''' lists, list messages, positions, FS version suffixes and timers.
''' </summary>
Friend Module Utilities

#Region "Types and constants"
    Public Class AsciiCompare
        Implements IComparer(Of String)

        Public Overloads Function Compare(ByVal x As String, ByVal y As String) As Integer _
            Implements System.Collections.Generic.IComparer(Of String).Compare

            ' Ordinal ignore-case gives the same order on every culture.
            Return (String.Compare(x, y, StringComparison.OrdinalIgnoreCase))

        End Function

    End Class

    ' Traffic-file actions for TrafficFiles.DoTrafficFiles; the same values as the TRAFFIC_*
    ' constants.
    Friend Enum Act
        ConvertFS9toX = TRAFFIC_CONVERT
        Search = TRAFFIC_FIND_AC
        ListFS9Trafficfiles = TRAFFIC_FIND_FS9
        CheckForAircraft = TRAFFIC_ARE_AC_USED
        MissingAircraft = TRAFFIC_MISSING_AC
        RestoreCruiseSpeeds = TRAFFIC_RESTORE
        GetUsedAircraft = TRAFFIC_WHERE_AC_USED
        Validate = TRAFFIC_VALIDATE
        FindUnusedAircraft = TRAFFIC_UNUSED_AC
        FindAPFromTrafficFiles = TRAFFIC_CHECKVISIT
    End Enum

    ' Version given by a file name suffix ("_FS9"/"_FSX": the fifth character from the end of
    ' "Traffic_FS9.bgl"). The same values as the FSVER_* constants.
    Friend Enum FifthInd
        None = FSVER_NONE
        FS9 = FSVER_FS9
        FSX = FSVER_FSX
    End Enum

    Friend Enum FSVersion
        None = FSVER_NONE
        FS9 = FSVER_FS9
        FSX = FSVER_FSX
    End Enum

    ' Repeat periods in minutes
    Friend Const MINUTES_IN_HOUR As Integer = 60
    Friend Const MINUTES_IN_2HOURS As Integer = 120
    Friend Const MINUTES_IN_4HOURS As Integer = 240
    Friend Const MINUTES_IN_6HOURS As Integer = 360
    Friend Const MINUTES_IN_8HOURS As Integer = 480
    Friend Const MINUTES_IN_HALFDAY As Integer = 720
    Friend Const MINUTES_IN_DAY As Integer = 1440
    Friend Const MINUTES_PER_DAY As Integer = 1440
    Friend Const MINUTES_IN_WEEK As Integer = 10080

    Private Const NM_PER_RADIAN As Double = 10800 / Math.PI
    ' ReadDataFile/WriteDataFile count in 32-bit values
    Private Const DATA_ITEM_SIZE As Integer = 4

    ' FS files are ANSI. Mono's default encoding is UTF-8 (and writes a byte-order mark), so
    ' Windows-1252 is used there instead.
    Private ReadOnly encFile As System.Text.Encoding = _
        If(System.Text.Encoding.Default.CodePage = 65001, System.Text.Encoding.GetEncoding(1252), System.Text.Encoding.Default)
#End Region

#Region "Conversions and numbers"
    ''' <summary>
    ''' Text is read like Val, so a leading number is enough: "50%", "3]" and "24Hr" give 50, 3 and
    ''' 24. Numbers are rounded. Empty text gives 0. Text that does not start with a number, or a
    ''' value out of range, gives 0 and a message naming sFieldName ("" or "*" means no message).
    ''' </summary>
    Friend Function MakeInt(ByVal oValue As Object, ByVal sFieldName As String) As Integer
        Dim nValue As Double
        Dim sValue As String
        Dim bBad As Boolean = False

        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return 0

        If TypeOf oValue Is String Then
            sValue = CStr(oValue).Trim
            If sValue = "" Then Return 0
            If "0123456789+-.".IndexOf(sValue.Chars(0)) < 0 Then
                bBad = True
            Else
                nValue = Val(sValue)
            End If
        Else
            Try
                nValue = CDbl(oValue)
            Catch ex As Exception
                bBad = True
            End Try
        End If

        If Not bBad Then
            bBad = Double.IsNaN(nValue) OrElse nValue > Integer.MaxValue OrElse nValue < Integer.MinValue
        End If

        If bBad Then
            If sFieldName <> "" AndAlso sFieldName <> "*" Then
                MsgBox(sFieldName & ": """ & oValue.ToString & """ is not a valid whole number.  0 is used.")
            End If
            Return 0
        End If

        Return CInt(nValue)
    End Function

    ''' <summary>
    ''' The number after the "=" of a cfg line: "Layer=12" gives 12. bTrim as in GetStringValue.
    ''' </summary>
    Friend Function GetNumericValue(ByVal sLine As String, ByVal bTrim As Boolean) As Double
        Return Val(GetStringValue(sLine, bTrim))
    End Function
#End Region

#Region "Paths and files"
    Private ReadOnly cPathSeparators() As Char = {"\"c, "/"c}

    ''' <summary>
    ''' True if the file exists. Never throws. bMsg shows a "not found" message when it does not.
    ''' </summary>
    Friend Function FileExists(ByVal sPath As String, Optional ByVal bMsg As Boolean = False) As Boolean
        If Not String.IsNullOrEmpty(sPath) AndAlso System.IO.File.Exists(sPath) Then Return True
        If bMsg Then MsgBox("File """ & sPath & """ not found.")
        Return False
    End Function

    ''' <summary>
    ''' True if the folder exists. Never throws. bMsg shows a "not found" message when it does not.
    ''' </summary>
    Friend Function FolderExists(ByVal sPath As String, Optional ByVal bMsg As Boolean = False) As Boolean
        If Not String.IsNullOrEmpty(sPath) AndAlso System.IO.Directory.Exists(sPath) Then Return True
        If bMsg Then MsgBox("Folder """ & sPath & """ not found.")
        Return False
    End Function

    ''' <summary>
    ''' The file or folder name at the end of a path, with any extension: "C:\FP\Traffic_X.bgl"
    ''' gives "Traffic_X.bgl".
    ''' </summary>
    Friend Function GetLastPathElement(ByVal sPath As String) As String
        If String.IsNullOrEmpty(sPath) Then Return ""
        sPath = sPath.TrimEnd(cPathSeparators)
        Return sPath.Substring(sPath.LastIndexOfAny(cPathSeparators) + 1)
    End Function

    ''' <summary>
    ''' The folder part of a path, without the trailing "\". "" when the path has no folder.
    ''' </summary>
    Friend Function GetFileFolder(ByVal sPath As String) As String
        If String.IsNullOrEmpty(sPath) Then Return ""
        Dim i As Integer = sPath.LastIndexOfAny(cPathSeparators)
        If i < 0 Then Return ""
        Return sPath.Substring(0, i)
    End Function

    ''' <summary>
    ''' The extension without the dot ("txt", "bgl", "zip"), or "".
    ''' </summary>
    Friend Function GetFileType(ByVal sPath As String) As String
        Dim sName As String = GetLastPathElement(sPath)
        Dim i As Integer = sName.LastIndexOf(".")
        If i < 0 Then Return ""
        Return sName.Substring(i + 1)
    End Function

    ''' <summary>
    ''' Splits a path into folder (no trailing "\"), file name and extension (no dot). When the
    ''' caller passes Nothing for sExt, the extension is not split off and sFileName keeps it
    ''' ("x.txt"); otherwise sFileName is the bare name ("x") and sExt gets "txt".
    ''' </summary>
    Friend Sub ParseFilePath(ByVal sPath As String, ByRef sFolder As String, ByRef sFileName As String, ByRef sExt As String)
        Dim bSplitExt As Boolean = sExt IsNot Nothing
        Dim sName As String = GetLastPathElement(sPath)
        Dim i As Integer

        sFolder = GetFileFolder(sPath)
        sFileName = sName
        If bSplitExt Then
            i = sName.LastIndexOf(".")
            If i >= 0 Then
                sFileName = sName.Substring(0, i)
                sExt = sName.Substring(i + 1)
            Else
                sExt = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' The part of the file name after the template prefix: "Flightplans_XYZ.txt" with template
    ''' "Flightplans" gives "_XYZ.txt", or "_XYZ" without the extension. "" if the name does not
    ''' start with the template.
    ''' </summary>
    Friend Function UniquePartOfFilename(ByVal sPath As String, ByVal sTemplate As String, ByVal bKeepExt As Boolean) As String
        Dim sName As String = GetLastPathElement(sPath)
        Dim i As Integer

        If Not sName.StartsWith(sTemplate, StringComparison.OrdinalIgnoreCase) Then Return ""
        sName = sName.Substring(sTemplate.Length)
        If Not bKeepExt Then
            i = sName.LastIndexOf(".")
            If i >= 0 Then sName = sName.Substring(0, i)
        End If
        Return sName
    End Function

    ''' <summary>
    ''' Appends the lines of the file to list. Returns the number of lines read; -1 if the file
    ''' is missing or cannot be read (no message).
    ''' </summary>
    Friend Function ReadTextFile_List(ByVal sPath As String, ByRef list As List(Of String)) As Integer
        Dim nLines As Integer = 0
        Dim sLine As String

        If Not FileExists(sPath) Then Return -1
        Try
            Using sr As New System.IO.StreamReader(sPath, encFile, True)
                sLine = sr.ReadLine
                Do While sLine IsNot Nothing
                    list.Add(sLine)
                    nLines += 1
                    sLine = sr.ReadLine
                Loop
            End Using
        Catch ex As Exception
            Return -1
        End Try
        Return nLines
    End Function

    ''' <summary>
    ''' As ReadTextFile_List, but replaces aLines with the lines of the file.
    ''' </summary>
    Friend Function ReadTextFile_Line(ByVal sPath As String, ByRef aLines() As String) As Integer
        Dim list As New List(Of String)
        Dim nLines As Integer = ReadTextFile_List(sPath, list)

        If nLines > 0 Then aLines = list.ToArray
        Return nLines
    End Function

    ''' <summary>
    ''' Overwrites the file with the lines (CR-LF ended), after a backup copy when backups are on.
    ''' Returns False, with a message, if the file cannot be written.
    ''' </summary>
    Friend Function WriteTextFile_List(ByVal sPath As String, ByRef list As List(Of String)) As Boolean
        If BackupFile(sPath) < 0 Then Return False
        Try
            Using sw As New System.IO.StreamWriter(sPath, False, encFile)
                For Each sLine As String In list
                    sw.Write(sLine & vbCrLf)
                Next
            End Using
            Return True
        Catch ex As Exception
            MsgBox("Unable to write """ & sPath & """." & vbCrLf & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the text as it is, appended to the file when bAppend. Returns False, with a
    ''' message, if the file cannot be written.
    ''' </summary>
    Friend Function WriteTextFile(ByVal sPath As String, ByVal sText As String, ByVal bAppend As Boolean) As Boolean
        Try
            Using sw As New System.IO.StreamWriter(sPath, bAppend, encFile)
                sw.Write(sText)
            End Using
            Return True
        Catch ex As Exception
            MsgBox("Unable to write """ & sPath & """." & vbCrLf & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads nCount 32-bit values (4 bytes each, at most buffer.Length bytes) from byte nOffset of
    ''' the file into buffer. False if the file is missing, too short or unreadable.
    ''' </summary>
    Friend Function ReadDataFile(ByVal sPath As String, ByRef buffer() As Byte, ByVal nOffset As Integer, ByVal nCount As Integer) As Boolean
        Dim nBytes As Integer = Math.Min(nCount * DATA_ITEM_SIZE, buffer.Length)
        Dim nRead As Integer = 0
        Dim n As Integer

        If Not FileExists(sPath) Then Return False
        Try
            Using fs As New System.IO.FileStream(sPath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                fs.Seek(nOffset, System.IO.SeekOrigin.Begin)
                Do While nRead < nBytes
                    n = fs.Read(buffer, nRead, nBytes - nRead)
                    If n <= 0 Then Exit Do
                    nRead += n
                Loop
            End Using
        Catch ex As Exception
            Return False
        End Try
        Return nRead = nBytes
    End Function

    ''' <summary>
    ''' Writes nCount 32-bit values (4 bytes each, at most buffer.Length bytes) from buffer at byte
    ''' nOffset of an existing file. Returns False, with a message on an I/O error, if it fails.
    ''' </summary>
    Friend Function WriteDataFile(ByVal sPath As String, ByVal buffer() As Byte, ByVal nOffset As Integer, ByVal nCount As Integer) As Boolean
        If Not FileExists(sPath) Then Return False
        Try
            Using fs As New System.IO.FileStream(sPath, System.IO.FileMode.Open, System.IO.FileAccess.Write)
                fs.Seek(nOffset, System.IO.SeekOrigin.Begin)
                fs.Write(buffer, 0, Math.Min(nCount * DATA_ITEM_SIZE, buffer.Length))
            End Using
            Return True
        Catch ex As Exception
            MsgBox("Unable to write """ & sPath & """." & vbCrLf & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes the file if it exists. Never throws; False if it could not be deleted.
    ''' </summary>
    Friend Function DeleteFile(ByVal sPath As String) As Boolean
        Try
            If FileExists(sPath) Then System.IO.File.Delete(sPath)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes the folder and everything in it, if it exists. Never throws; False (with a message
    ''' when bMsg) if it could not be deleted.
    ''' </summary>
    Friend Function DeleteFolder(ByVal sPath As String, ByVal bMsg As Boolean) As Boolean
        Try
            If FolderExists(sPath) Then System.IO.Directory.Delete(sPath, True)
            Return True
        Catch ex As Exception
            If bMsg Then MsgBox("Unable to delete folder """ & sPath & """." & vbCrLf & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes the files in the folder; with SearchAllSubDirectories also its subfolders, leaving
    ''' the folder empty. Never throws.
    ''' </summary>
    Friend Function DeleteFilesInFolder(ByVal sFolder As String, ByVal eSearch As Microsoft.VisualBasic.FileIO.SearchOption) As Boolean
        Try
            Dim dir As New System.IO.DirectoryInfo(sFolder)
            For Each fi As System.IO.FileInfo In dir.GetFiles
                fi.Delete()
            Next
            If eSearch = Microsoft.VisualBasic.FileIO.SearchOption.SearchAllSubDirectories Then
                For Each di As System.IO.DirectoryInfo In dir.GetDirectories
                    di.Delete(True)
                Next
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates the folder and any missing parent folders. True if it exists afterwards.
    ''' </summary>
    Friend Function CreateFolder(ByVal sPath As String) As Boolean
        Try
            System.IO.Directory.CreateDirectory(sPath)
            Return True
        Catch ex As Exception
            MsgBox("Unable to create folder """ & sPath & """." & vbCrLf & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies the file. False, without a message, if the source is missing or the copy fails
    ''' (also when the destination exists and bOverwrite is False).
    ''' </summary>
    Friend Function CopyFile(ByVal sSource As String, ByVal sDest As String, ByVal bOverwrite As Boolean) As Boolean
        Try
            If Not FileExists(sSource) Then Return False
            System.IO.File.Copy(sSource, sDest, bOverwrite)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies the folder tree to sDest. Existing files are kept unless bOverwrite.
    ''' </summary>
    Friend Function CopyFolder(ByVal sSource As String, ByVal sDest As String, ByVal bOverwrite As Boolean) As Boolean
        Try
            CopyTree(New System.IO.DirectoryInfo(sSource), sDest, bOverwrite)
            Return True
        Catch ex As Exception
            MsgBox("Unable to copy folder """ & sSource & """ to """ & sDest & """." & vbCrLf & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies each subfolder of sSource whose name matches sWildcard ("texture*"; "" means all)
    ''' into sDest, keeping its name. bFiles also copies the files at the top of sSource, so with
    ''' "" and bFiles sDest gets a copy of the whole of sSource. Existing files are kept unless
    ''' bOverwrite.
    ''' </summary>
    Friend Function CopyFolders(ByVal sSource As String, ByVal sDest As String, ByVal sWildcard As String, _
                                ByVal bFiles As Boolean, ByVal bOverwrite As Boolean) As Boolean
        Try
            Dim dir As New System.IO.DirectoryInfo(sSource)
            If sWildcard = "" Then sWildcard = "*"
            For Each di As System.IO.DirectoryInfo In dir.GetDirectories
                If NameMatches(di.Name, sWildcard) Then
                    CopyTree(di, System.IO.Path.Combine(sDest, di.Name), bOverwrite)
                End If
            Next
            If bFiles Then
                System.IO.Directory.CreateDirectory(sDest)
                For Each fi As System.IO.FileInfo In dir.GetFiles
                    CopyOneFile(fi, sDest, bOverwrite)
                Next
            End If
            Return True
        Catch ex As Exception
            MsgBox("Unable to copy folders from """ & sSource & """ to """ & sDest & """." & vbCrLf & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies the files of sSource (not its subfolders) whose names match sWildcard ("*.*") into
    ''' sDest, replacing existing ones.
    ''' </summary>
    Friend Function CopyFiles_Wildcard(ByVal sSource As String, ByVal sDest As String, ByVal sWildcard As String) As Boolean
        Try
            System.IO.Directory.CreateDirectory(sDest)
            For Each fi As System.IO.FileInfo In New System.IO.DirectoryInfo(sSource).GetFiles
                If NameMatches(fi.Name, sWildcard) Then CopyOneFile(fi, sDest, True)
            Next
            Return True
        Catch ex As Exception
            MsgBox("Unable to copy files from """ & sSource & """ to """ & sDest & """." & vbCrLf & ex.Message)
            Return False
        End Try
    End Function

    ' Copies a folder tree; throws on failure.
    Private Sub CopyTree(ByVal dir As System.IO.DirectoryInfo, ByVal sDest As String, ByVal bOverwrite As Boolean)
        System.IO.Directory.CreateDirectory(sDest)
        For Each fi As System.IO.FileInfo In dir.GetFiles
            CopyOneFile(fi, sDest, bOverwrite)
        Next
        For Each di As System.IO.DirectoryInfo In dir.GetDirectories
            CopyTree(di, System.IO.Path.Combine(sDest, di.Name), bOverwrite)
        Next
    End Sub

    Private Sub CopyOneFile(ByVal fi As System.IO.FileInfo, ByVal sDest As String, ByVal bOverwrite As Boolean)
        Dim sFile As String = System.IO.Path.Combine(sDest, fi.Name)
        If bOverwrite OrElse Not System.IO.File.Exists(sFile) Then fi.CopyTo(sFile, True)
    End Sub

    ' Windows wildcard match, ignoring case ("*.*" matches every name).
    Private Function NameMatches(ByVal sName As String, ByVal sWildcard As String) As Boolean
        If sWildcard = "*.*" Then Return True
        Return sName.ToUpperInvariant Like sWildcard.ToUpperInvariant
    End Function

    ''' <summary>
    ''' When backups are on (bBackupFiles), copies an existing file to the same name with ".bak"
    ''' as its extension, so it may then be overwritten or appended to. Returns 1 if copied, 0 if
    ''' no copy was needed, -1 (with a message) if the copy failed.
    ''' </summary>
    Friend Function BackupFile(ByVal sPath As String) As Integer
        If Not bBackupFiles OrElse Not FileExists(sPath) Then Return 0
        Try
            System.IO.File.Copy(sPath, System.IO.Path.ChangeExtension(sPath, ".bak"), True)
            Return 1
        Catch ex As Exception
            MsgBox("Unable to make a backup copy of """ & sPath & """." & vbCrLf & ex.Message)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Extracts the archive into sFolder (created if needed), keeping its folders. Existing files
    ''' are replaced when bOverwrite. Returns the number of files in the archive now in sFolder;
    ''' -1, with a message, on failure.
    ''' </summary>
    Friend Function UnzipFile(ByVal sZip As String, ByVal sFolder As String, ByVal bOverwrite As Boolean) As Integer
        Dim nFiles As Integer = 0
        Dim sRoot As String
        Dim sName As String
        Dim sFile As String

        Try
            System.IO.Directory.CreateDirectory(sFolder)
            sRoot = System.IO.Path.GetFullPath(sFolder).TrimEnd(System.IO.Path.DirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
            Using zip As System.IO.Compression.ZipArchive = System.IO.Compression.ZipFile.OpenRead(sZip)
                For Each entry As System.IO.Compression.ZipArchiveEntry In zip.Entries
                    ' Entry names may use either separator
                    sName = entry.FullName.Replace("\"c, "/"c).Replace("/"c, System.IO.Path.DirectorySeparatorChar)
                    sFile = System.IO.Path.GetFullPath(System.IO.Path.Combine(sFolder, sName))
                    ' Entries that would land outside sFolder are skipped
                    If Not sFile.StartsWith(sRoot, StringComparison.OrdinalIgnoreCase) Then Continue For
                    If sName.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
                        System.IO.Directory.CreateDirectory(sFile)
                    Else
                        System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(sFile))
                        If bOverwrite OrElse Not System.IO.File.Exists(sFile) Then
                            System.IO.Compression.ZipFileExtensions.ExtractToFile(entry, sFile, True)
                        End If
                        nFiles += 1
                    End If
                Next
            End Using
        Catch ex As Exception
            MsgBox("Unable to extract """ & sZip & """." & vbCrLf & ex.Message)
            Return -1
        End Try
        Return nFiles
    End Function

    ''' <summary>
    ''' True if the file is a readable zip archive; bMsg shows a message when it is not.
    ''' bTestEntries also decompresses every entry to check its data.
    ''' </summary>
    Friend Function IsZip(ByVal sPath As String, ByVal bMsg As Boolean, ByVal bTestEntries As Boolean) As Boolean
        Try
            Using zip As System.IO.Compression.ZipArchive = System.IO.Compression.ZipFile.OpenRead(sPath)
                If bTestEntries Then
                    For Each entry As System.IO.Compression.ZipArchiveEntry In zip.Entries
                        Using s As System.IO.Stream = entry.Open()
                            s.CopyTo(System.IO.Stream.Null)
                        End Using
                    Next
                End If
            End Using
            Return True
        Catch ex As Exception
            If bMsg Then MsgBox("""" & sPath & """ is not a readable zip archive." & vbCrLf & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Open-file dialog starting in sDir, with the MakeFileFilter filter for sTemplate and sExt
    ''' ("**" gives all AIFP source types). Returns the chosen path, or "" if cancelled. With
    ''' bUpdateDir, sDir is set to the chosen file's folder.
    ''' </summary>
    Friend Function GetFileToOpen(ByRef sDir As String, ByVal bUpdateDir As Boolean, ByVal sTemplate As String, _
                                  ByVal sExt As String, ByVal sTitle As String) As String
        Dim sPath As String = ""

        Using dlg As New OpenFileDialog
            dlg.Filter = MakeFileFilter(sTemplate, sExt)
            dlg.CheckFileExists = True
            dlg.RestoreDirectory = True
            If FolderExists(sDir) Then dlg.InitialDirectory = sDir
            If sTitle <> "" Then dlg.Title = sTitle
            If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then sPath = dlg.FileName
        End Using

        If sPath <> "" AndAlso bUpdateDir Then sDir = GetFileFolder(sPath)
        Return sPath
    End Function

    ''' <summary>
    ''' Save-file dialog counterpart of GetFileToOpen, proposing sDefaultName. With bCheckTemplate
    ''' the name goes through CheckSaveFileName_Standard (offer of the template prefix). oOwner, if
    ''' a window, owns the dialog. Returns the path, or "" if cancelled.
    ''' </summary>
    Friend Function GetFileForSave(ByRef sDir As String, ByVal bUpdateDir As Boolean, ByVal sDefaultName As String, _
                                   ByVal sTemplate As String, ByVal sExt As String, ByVal bCheckTemplate As Boolean, _
                                   ByVal oOwner As Object, ByVal sTitle As String) As String
        Dim sPath As String = ""
        Dim eResult As System.Windows.Forms.DialogResult

        Using dlg As New SaveFileDialog
            dlg.Filter = MakeFileFilter(sTemplate, sExt)
            If Not sExt.StartsWith("*") Then dlg.DefaultExt = sExt
            dlg.FileName = sDefaultName
            dlg.RestoreDirectory = True
            If FolderExists(sDir) Then dlg.InitialDirectory = sDir
            If sTitle <> "" Then dlg.Title = sTitle
            If TypeOf oOwner Is IWin32Window Then
                eResult = dlg.ShowDialog(CType(oOwner, IWin32Window))
            Else
                eResult = dlg.ShowDialog()
            End If
            If eResult = System.Windows.Forms.DialogResult.OK Then sPath = dlg.FileName
        End Using

        If sPath <> "" AndAlso bCheckTemplate AndAlso sTemplate <> "" Then sPath = CheckSaveFileName_Standard(sPath, sTemplate)
        If sPath <> "" AndAlso bUpdateDir Then sDir = GetFileFolder(sPath)
        Return sPath
    End Function

    ''' <summary>
    ''' Folder dialog starting at sPath, described by sPrompt. Returns the folder, or "" if
    ''' cancelled.
    ''' </summary>
    Friend Function BrowseFolders(ByVal sPath As String, ByVal sPrompt As String) As String
        Using dlg As New FolderBrowserDialog
            dlg.Description = sPrompt
            If FolderExists(sPath) Then dlg.SelectedPath = sPath
            If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then Return dlg.SelectedPath
        End Using
        Return ""
    End Function

    ''' <summary>
    ''' A value of HKLM\SOFTWARE\Microsoft\Microsoft Games\Flight Simulator\sVersion (or of the
    ''' Wow6432Node copy), e.g. ("9.0", "EXE Path"). "" if absent. bTrimSlash drops a trailing "\".
    ''' </summary>
    Friend Function GetRegItem(ByVal sVersion As String, ByVal sValueName As String, ByVal bTrimSlash As Boolean) As String
        Dim sKeys() As String = {"HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Microsoft Games\Flight Simulator\", _
                                 "HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Microsoft\Microsoft Games\Flight Simulator\"}
        Dim oValue As Object
        Dim sValue As String = ""

        For Each sKey As String In sKeys
            Try
                oValue = Microsoft.Win32.Registry.GetValue(sKey & sVersion, sValueName, Nothing)
            Catch ex As Exception
                oValue = Nothing
            End Try
            If oValue IsNot Nothing Then sValue = oValue.ToString.Trim
            If sValue <> "" Then Exit For
        Next

        If bTrimSlash Then sValue = sValue.TrimEnd("\"c)
        Return sValue
    End Function
#End Region

#Region "cfg/ini text lists"
    ' "[section]" header lines
    Private Function IsCfgHeader(ByVal sLine As String) As Boolean
        Return sLine.TrimStart.StartsWith("[")
    End Function

    ' Index of the sItem line in the section at nSectionIndex, or -1. The line at nSectionIndex
    ' is part of the section unless it is a header (files without headers start at 0). nLast
    ' returns the last non-blank line of the section (or the section start).
    Private Function FindCfgItemLine(ByRef list As List(Of String), ByVal nSectionIndex As Integer, _
                                     ByVal sItem As String, ByRef nLast As Integer) As Integer
        Dim i As Integer = nSectionIndex

        nLast = nSectionIndex
        If IsCfgHeader(list(i)) Then i += 1
        Do While i < list.Count AndAlso Not IsCfgHeader(list(i))
            If GetCfgVarName(list(i)).Equals(sItem, StringComparison.OrdinalIgnoreCase) Then Return i
            If list(i).Trim <> "" Then nLast = i
            i += 1
        Loop
        Return -1
    End Function

    ''' <summary>
    ''' The value (trimmed) of the "sItem=" line of the section starting at nSectionIndex, up to
    ''' the next "[" header. Case-insensitive. "" if not found or nSectionIndex is not in the list.
    ''' </summary>
    Friend Function GetCfgItem(ByRef list As List(Of String), ByVal nSectionIndex As Integer, ByVal sItem As String) As String
        Dim nLast As Integer
        Dim i As Integer

        If nSectionIndex < 0 OrElse nSectionIndex >= list.Count Then Return ""
        i = FindCfgItemLine(list, nSectionIndex, sItem, nLast)
        If i < 0 Then Return ""
        Return GetStringValue(list(i), True)
    End Function

    ''' <summary>
    ''' Index of the first line at or after nStart that starts with sSection (case-insensitive, so
    ''' "[fltsim." finds "[FLTSIM.3]"), or -1.
    ''' </summary>
    Friend Function FindCfgSection(ByRef list As List(Of String), ByVal nStart As Integer, ByVal sSection As String) As Integer
        If nStart < 0 Then nStart = 0
        For i As Integer = nStart To list.Count - 1
            If list(i).TrimStart.StartsWith(sSection, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Index of the last line of the section at nSectionIndex: the line before the next "["
    ''' header, or the last line of the list. -1 if nSectionIndex is not in the list.
    ''' </summary>
    Friend Function FindCfgSectionEnd(ByRef list As List(Of String), ByVal nSectionIndex As Integer) As Integer
        If nSectionIndex < 0 OrElse nSectionIndex >= list.Count Then Return -1
        For i As Integer = nSectionIndex + 1 To list.Count - 1
            If IsCfgHeader(list(i)) Then Return i - 1
        Next
        Return list.Count - 1
    End Function

    ''' <summary>
    ''' For SaveCfgItem: the index (greater than 0) of the "sItem=" line in the section at
    ''' nSectionIndex; if absent, the negated index at which to insert it (after the last non-blank
    ''' line of the section); 0 if nSectionIndex is not in the list.
    ''' </summary>
    Friend Function FindCfgItem(ByRef list As List(Of String), ByVal nSectionIndex As Integer, ByVal sItem As String) As Integer
        Dim nLast As Integer
        Dim i As Integer

        If nSectionIndex < 0 OrElse nSectionIndex >= list.Count Then Return 0
        i = FindCfgItemLine(list, nSectionIndex, sItem, nLast)
        If i >= 0 Then Return i
        Return -(nLast + 1)
    End Function

    ''' <summary>
    ''' The trimmed name before the first "=" of a line; "" if there is no "=".
    ''' </summary>
    Friend Function GetCfgVarName(ByVal sLine As String) As String
        Dim i As Integer = sLine.IndexOf("=")
        If i < 0 Then Return ""
        Return sLine.Substring(0, i).Trim
    End Function

    ''' <summary>
    ''' The text after the first "=" of a line ("" if there is none), trimmed when bTrim.
    ''' </summary>
    Friend Function GetStringValue(ByVal sLine As String, ByVal bTrim As Boolean) As String
        Dim i As Integer = sLine.IndexOf("=")
        Dim sValue As String

        If i < 0 Then Return ""
        sValue = sLine.Substring(i + 1)
        If bTrim Then sValue = sValue.Trim
        Return sValue
    End Function
#End Region

#Region "Lists and messages"
    ''' <summary>
    ''' Inserts s unless already present (ignoring case), keeping the list sorted in AsciiCompare
    ''' order for BinarySearch. True if it was added.
    ''' </summary>
    Friend Function MakeUniqueList_Str(ByRef list As List(Of String), ByVal s As String) As Boolean
        Dim i As Integer = list.BinarySearch(s, New AsciiCompare)

        If i >= 0 Then Return False
        list.Insert(-i - 1, s)
        Return True
    End Function

    ''' <summary>
    ''' Inserts n unless already present, keeping the list in ascending order. True if it was added.
    ''' </summary>
    Friend Function MakeUniqueList_Int(ByRef list As List(Of Integer), ByVal n As Integer) As Boolean
        Dim i As Integer = list.BinarySearch(n)

        If i >= 0 Then Return False
        list.Insert(-i - 1, n)
        Return True
    End Function

    ''' <summary>
    ''' Keeps sorted (AsciiCompare) "s,count" entries: adds nCount to the entry for s, or inserts
    ''' "s,nCount". True if a new entry was inserted.
    ''' </summary>
    Friend Function MakeUniqueListandCount_Str(ByRef list As List(Of String), ByVal s As String, ByVal nCount As Integer) As Boolean
        Dim sKey As String = s & ","
        Dim i As Integer = list.BinarySearch(sKey, New AsciiCompare)

        ' "s," sorts just before "s,count", so the insertion point is that entry if it exists.
        If i < 0 Then i = -i - 1
        If i < list.Count AndAlso list(i).StartsWith(sKey, StringComparison.OrdinalIgnoreCase) Then
            list(i) = sKey & (MakeInt(list(i).Substring(sKey.Length), "") + nCount).ToString
            Return False
        End If
        list.Insert(i, sKey & nCount.ToString)
        Return True
    End Function

    ''' <summary>
    ''' The items for a message: bLines puts each on its own line (each preceded by a line break),
    ''' otherwise they are comma-separated on one line.
    ''' </summary>
    Friend Function UniqueListMsg(Of T)(ByRef list As List(Of T), ByVal bLines As Boolean) As String
        Dim sMsg As String = ""

        For Each item As T In list
            If bLines Then
                sMsg &= vbCrLf & item.ToString
            ElseIf sMsg = "" Then
                sMsg = item.ToString
            Else
                sMsg &= ", " & item.ToString
            End If
        Next
        Return sMsg
    End Function

    ''' <summary>
    ''' Appends the lines to s, separated by line breaks.
    ''' </summary>
    Friend Sub AddListToString(ByRef list As List(Of String), ByRef s As String)
        For i As Integer = 0 To list.Count - 1
            If i > 0 Then s &= vbCrLf
            s &= list(i)
        Next
    End Sub

    ''' <summary>
    ''' Adds the lines of s (split at line breaks) to the list.
    ''' </summary>
    Friend Sub AddStringToList(ByVal s As String, ByRef list As List(Of String))
        list.AddRange(Split(s, vbCrLf))
    End Sub

    ''' <summary>
    ''' Report-line prefix: (12, "LINE ") gives "LINE 12: ".
    ''' </summary>
    Friend Function MsgNewLine(ByVal n As Integer, ByVal sPrefix As String) As String
        Return sPrefix & n.ToString & ": "
    End Function
#End Region

#Region "Geography"
    ''' <summary>
    ''' Great-circle arc between two positions (radians, east and north positive), in radians
    ''' (times 3437.7 gives NM). With bCalcBearing, nBearing is the initial course, 0 to 2 pi
    ''' clockwise from north.
    ''' </summary>
    Friend Sub GreatCircle(ByVal nLat1 As Double, ByVal nLon1 As Double, ByVal nLat2 As Double, ByVal nLon2 As Double, _
                           ByRef nDist As Double, ByRef nBearing As Double, ByVal bCalcBearing As Boolean)
        Dim nSinDLat As Double = Math.Sin((nLat2 - nLat1) / 2)
        Dim nSinDLon As Double = Math.Sin((nLon2 - nLon1) / 2)
        Dim nHav As Double = nSinDLat * nSinDLat + Math.Cos(nLat1) * Math.Cos(nLat2) * nSinDLon * nSinDLon

        ' Haversine; rounding can push nHav just past 1
        If nHav > 1 Then nHav = 1
        nDist = 2 * Math.Asin(Math.Sqrt(nHav))

        If bCalcBearing Then
            nBearing = Math.Atan2(Math.Sin(nLon2 - nLon1) * Math.Cos(nLat2), _
                                  Math.Cos(nLat1) * Math.Sin(nLat2) - Math.Sin(nLat1) * Math.Cos(nLat2) * Math.Cos(nLon2 - nLon1))
            If nBearing < 0 Then nBearing += 2 * Math.PI
        End If
    End Sub

    ''' <summary>
    ''' Quick approximate distance in NM (flat-earth over the pair), good enough to tell whether
    ''' two airport positions are within a few miles.
    ''' </summary>
    Friend Function CoarseDistance(ByVal nLat1 As Double, ByVal nLon1 As Double, ByVal nLat2 As Double, ByVal nLon2 As Double) As Double
        Dim nX As Double = Math.IEEERemainder(nLon2 - nLon1, 2 * Math.PI) * Math.Cos((nLat1 + nLat2) / 2)
        Dim nY As Double = nLat2 - nLat1

        Return Math.Sqrt(nX * nX + nY * nY) * NM_PER_RADIAN
    End Function

    ' Splits a position into its sign prefix (N, S, E, W, "-" or "") and degrees. Takes TTools
    ' "N47* 27.68'", "D M.mm" ("N47 27.68") and decimal degrees ("-0.4614", "N47.4613").
    Private Sub ParsePos(ByVal sPos As String, ByRef sPrefix As String, ByRef nDegrees As Double)
        Dim s As String = sPos.Trim.Replace(",", ".")
        Dim i As Integer

        sPrefix = ""
        nDegrees = 0
        If s = "" Then Return
        If "NSEW+-".IndexOf(Char.ToUpper(s.Chars(0))) >= 0 Then
            sPrefix = Char.ToUpper(s.Chars(0)).ToString
            If sPrefix = "+" Then sPrefix = ""
            s = s.Substring(1).Trim
        End If
        i = s.IndexOfAny({"*"c, " "c})
        If i >= 0 Then
            nDegrees = Val(s.Substring(0, i)) + Val(s.Substring(i + 1).Trim) / 60
        Else
            nDegrees = Val(s)
        End If
    End Sub

    ' Degrees as "47* 27.68000'" (as AirportEditor.FormatPosForFile)
    Private Function FormatDDMMmm(ByVal nDegrees As Double) As String
        Dim nDeg As Double = Int(nDegrees)
        Dim nMin As Double = Math.Round((nDegrees - nDeg) * 60, 5)

        If nMin >= 60 Then
            nDeg += 1
            nMin -= 60
        End If
        Return nDeg.ToString("#00", System.Globalization.CultureInfo.InvariantCulture) & "* " & _
            nMin.ToString("00.00000", System.Globalization.CultureInfo.InvariantCulture) & "'"
    End Function

    ''' <summary>
    ''' TTools position "N47* 27.68'" / "W000* 27.684'" (or one in the other forms ParsePos takes)
    ''' to signed radians. S, W and "-" are negative.
    ''' </summary>
    Friend Function DDMMmmToRadians(ByVal sPos As String) As Double
        Dim sPrefix As String = ""
        Dim nDegrees As Double

        ParsePos(sPos, sPrefix, nDegrees)
        If sPrefix = "S" OrElse sPrefix = "W" OrElse sPrefix = "-" Then nDegrees = -nDegrees
        Return nDegrees * Math.PI / 180
    End Function

    ''' <summary>
    ''' Radians to "N47* 27.68000'": N/S for a latitude (bLat), E/W otherwise; 0 is N or E.
    ''' </summary>
    Friend Function RadiansToDDMMmm(ByVal nRad As Double, ByVal bLat As Boolean) As String
        Dim nDegrees As Double = nRad * 180 / Math.PI
        Dim sPrefix As String

        If bLat Then
            sPrefix = If(nDegrees < 0, "S", "N")
        Else
            sPrefix = If(nDegrees < 0, "W", "E")
        End If
        Return sPrefix & FormatDDMMmm(Math.Abs(nDegrees))
    End Function

    ''' <summary>
    ''' An AirportList position (TTools, "D M.mm" or decimal degrees) in TTools form
    ''' "N47* 27.68000'". The hemisphere letter is kept; a negative decimal value keeps "-". "" stays "".
    ''' </summary>
    Friend Function PosToTToolsFormat(ByVal sPos As String) As String
        Dim sPrefix As String = ""
        Dim nDegrees As Double

        If sPos.Trim = "" Then Return ""
        ParsePos(sPos, sPrefix, nDegrees)
        ' A signed decimal value ("-0.4614") has no letter; it keeps its sign as "-"
        If nDegrees < 0 Then
            sPrefix = "-"
            nDegrees = -nDegrees
        End If
        Return sPrefix & FormatDDMMmm(nDegrees)
    End Function
#End Region

#Region "Versions and timers"
    ''' <summary>
    ''' FifthInd.FS9, FifthInd.FSX or FifthInd.None from the "_FS9"/"_FSX" suffix of a file name,
    ''' with or without ".bgl"/".txt" (Common.GetFSVerFromFileName). bExt is not needed for that,
    ''' since the name is read either way.
    ''' </summary>
    Friend Function CheckVerSuffix(ByVal sName As String, ByVal bExt As Boolean) As Integer
        Return GetFSVerFromFileName(sName)
    End Function

    ''' <summary>
    ''' Creates and starts a timer calling handler every nIntervalMs (an existing one is cleared
    ''' first).
    ''' </summary>
    Friend Sub MakeTimer(ByRef tmr As System.Windows.Forms.Timer, ByVal nIntervalMs As Integer, ByVal handler As EventHandler)
        ClearTimer(tmr)
        tmr = New System.Windows.Forms.Timer
        tmr.Interval = nIntervalMs
        AddHandler tmr.Tick, handler
        tmr.Start()
    End Sub

    ''' <summary>
    ''' Stops and disposes the timer, so its Tick handler no longer runs, and sets it to Nothing.
    ''' Safe when already Nothing.
    ''' </summary>
    Friend Sub ClearTimer(ByRef tmr As System.Windows.Forms.Timer)
        If tmr Is Nothing Then Return
        tmr.Stop()
        tmr.Dispose()
        tmr = Nothing
    End Sub
#End Region

End Module
