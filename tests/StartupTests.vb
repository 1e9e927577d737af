''' <summary>The data files shipped beside the exe, read as Main_Panel_Load reads them.</summary>
Public Class StartupTests

    <Fact>
    Public Sub ShippedAirportsHaveIATACodesAndLocalTimes()
        Dim nStd, nSum As Integer, bHas As Boolean
        TestHome.Prepare()
        Assert.Equal("LHR", listAirport.GetAirportIATA_ICAO("EGLL"))
        listAirport.GetUTCOffset_ICAO("KJFK", nStd, nSum, bHas)
        Assert.True(bHas)
        Assert.Equal(-300, nStd)
        Assert.Equal(-240, nSum)
    End Sub

End Class
