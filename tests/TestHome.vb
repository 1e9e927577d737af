<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program reads its files from Application.StartupPath, which under dotnet test is the test
''' host's folder, and keeps its lists in shared modules (so tests run one at a time). Prepare copies
''' the data files shipped beside AIFP2.exe there, as an install has them; Stubs makes a fresh copy
''' of the simulator stand-ins of stubs/ and points the program's install paths at it.
''' </summary>
Friend Module TestHome

    Friend ReadOnly SP As String = Windows.Forms.Application.StartupPath
    ' CodeBase, not Location: xunit runs a shadow copy of the test assembly.
    Friend ReadOnly Repo As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(TestHome).Assembly.CodeBase).LocalPath), "..", "..", "..", ".."))
    ' Mono reads MONO_REGISTRY_PATH when the registry is first used, so the tests' own registry
    ' folder is set as soon as this module is touched.
    Friend ReadOnly RegistryPath As String = SetRegistryPath()
    Private bReady As Boolean

    Private Function SetRegistryPath() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "aifp-registry-" & Guid.NewGuid.ToString("N"))
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", sDir)
        Return sDir
    End Function

    Friend Sub Prepare()
        ' libgdiplus can corrupt its heap when the finalizer thread frees a font while a form
        ' draws: the fonts of the forms that earlier tests left are freed here, while none draws.
        GC.Collect() : GC.WaitForPendingFinalizers()
        If bReady Then Return
        For Each sFile As String In Directory.GetFiles(Path.Combine(Repo, "src", "Data"))
            File.Copy(sFile, Path.Combine(SP, Path.GetFileName(sFile)), True)
        Next
        For Each sFolder As String In {"Work", "Unzip", "Repaints", "FlightPlans", "TrafficFiles"}
            Directory.CreateDirectory(Path.Combine(SP, sFolder))
        Next
        File.Copy(Path.Combine(SP, "AirportList_Base.dat"), Path.Combine(SP, "AirportList.dat"), True)
        File.Copy(Path.Combine(SP, "Timezone_Base.dat"), Path.Combine(SP, "Timezone.dat"), True)
        ' libgdiplus opens the header logo "<exe folder>\AIFP.gif" by its literal name.
        For Each sGif As String In {"AIFP.gif", "airlinelogo.gif"}
            Process.Start("ln", "-sfn """ & Path.Combine(SP, sGif) & """ """ & SP & "\" & sGif & """").WaitForExit()
        Next
        listAirport.GetAirportList()
        listAirport.MakeAirportIndicesLists()
        Common.listUTCOffsets.Clear()
        Utilities.ReadTextFile_List(Path.Combine(SP, "Timezone.dat"), Common.listUTCOffsets)
        Common.listUTCOffsets.Sort(New Utilities.AsciiCompare)
        bReady = True
    End Sub

    ''' <summary>A new temporary copy of stubs/FS9, stubs/FSX and stubs/ProgramData; returns its folder.</summary>
    Friend Function Stubs() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "aifp-sims-" & Guid.NewGuid.ToString("N"))
        Process.Start("cp", "-a """ & Path.Combine(Repo, "stubs") & """ """ & sDir & """").WaitForExit()
        Common.sPath_FS9 = Path.Combine(sDir, "FS9")
        Common.sPath_FSX = Path.Combine(sDir, "FSX")
        Common.sPath_FSX_Cfg = Path.Combine(sDir, "FSX", "FSX.cfg")
        Return sDir
    End Function

End Module
