''' <summary>The aircraft.cfg reading and writing that the aircraft jobs rest on (AircraftCfg over Utilities' cfg helpers).</summary>
Public Class AircraftCfgTests

    Private Shared Function Cfg() As List(Of String)
        Return New List(Of String) From {
            "[fltsim.0]", "title=AI A320 Lufthansa", "atc_id=D-AIPA // reg", "",
            "[fltsim.1]", "title=AI A320 Air France", "ui_variation=Air France",
            "[General]", "atc_type=AIRBUS", "category=airplane",
            "[Reference Speeds]", "cruise_speed=447", ""}
    End Function

    <Fact>
    Public Sub ReadsTitlesItemsAndSpeedBySection()
        Dim list As List(Of String) = Cfg()
        Dim listTitles As New List(Of String)
        Assert.True(AircraftCfg.GetAITitles(list, listTitles))
        Assert.Equal({"AI A320 Lufthansa", "AI A320 Air France"}, listTitles)
        Assert.True(AircraftCfg.IsAircraft(list))
        Assert.Equal(447, AircraftCfg.GetCruiseSpeed(list))
        Assert.Equal(4, AircraftCfg.FindAIData(list, "ai a320 air france"))
        Assert.Equal(-1, AircraftCfg.FindAIData(list, "AI B747-400 Lufthansa"))
        ' An item is looked for in its own section only.
        Assert.Equal("Air France", AircraftCfg.GetAIDataItem(list, "AI A320 Air France", "ui_variation"))
        Assert.Equal("", AircraftCfg.GetAIDataItem(list, "AI A320 Lufthansa", "ui_variation"))
    End Sub

    <Fact>
    Public Sub SavesIntoTheRightSectionKeepingComments()
        Dim list As List(Of String) = Cfg()
        ' Replacing keeps a trailing comment; a new item goes at the end of its section.
        Assert.True(AircraftCfg.SaveAIDataItem(list, "AI A320 Lufthansa", "atc_id", "D-AIPB", True))
        Assert.Equal("atc_id=D-AIPB         // reg", list(2))
        Assert.True(AircraftCfg.SaveAIDataItem(list, "AI A320 Air France", "atc_airline", "AIRFRANS", False))
        Assert.Equal("atc_airline=AIRFRANS", list(7))
        Assert.Equal("[General]", list(8))
        ' A blank value for an item that was not there before is not added.
        Assert.True(AircraftCfg.SaveAIDataItem(list, "AI A320 Air France", "atc_heavy", "", False))
        Assert.Equal(14, list.Count)
    End Sub

End Class
