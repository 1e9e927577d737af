''' <summary>
''' The time rules the flight-plan jobs rest on (Time_and_TimeZones): times in minutes within the
''' repeat period, day-of-week prefixes (0 = Sunday) and next-day suffixes, repeat periods, UTC
''' offsets from Timezone.dat with summer time, the fixed time zone, and day flags moved across
''' midnight.
''' </summary>
Public Class TimeTests

    Private Shared Sub Reset()
        TestHome.Prepare()
        Common.bUseLocalTime = False
        Common.bUseSummerTime = False
        Common.nTimeZoneOffset = 0
        Common.nSit_Minimum = 5
    End Sub

    <Fact>
    Public Sub DayPrefixesAndSuffixesGiveMinutesInThePeriod()
        Reset()
        Assert.Equal(420, Time_and_TimeZones.TimeValue("07:00", 1440))
        ' "d/" is the day of the week, 0 = Sunday: Monday 07:00.
        Assert.Equal(1860, Time_and_TimeZones.TimeValue("1/07:00", 10080))
        Assert.Equal(2, Time_and_TimeZones.GetDayPrefix("12/07:00"))
        ' "+1" is one repeat period later, one day for weekly plans.
        Assert.Equal(1860, Time_and_TimeZones.TimeValue("07:00+1", 1440))
        Assert.Equal(1860, Time_and_TimeZones.TimeValue("07:00+1", 10080))
        Assert.Equal(1140, Time_and_TimeZones.TimeValue("07:00+1", 720))
        ' "-1" is one period earlier: an arrival shown on the day before its departure's day.
        Assert.Equal(-1020, Time_and_TimeZones.TimeValue("07:00-1", 1440))
        ' Seconds over 30 round up, carrying past midnight into the next day (Saturday to Sunday).
        Assert.Equal(751, Time_and_TimeZones.TimeValue("12:30:45", 1440))
        Assert.Equal(0, Time_and_TimeZones.TimeValue("6/23:59:45", 10080))
        ' Day 7 and one-digit hours are not times.
        Assert.Equal(-2500, Time_and_TimeZones.TimeValue("7/07:00", 10080))
        Assert.Equal(-2500, Time_and_TimeZones.TimeValue("7:00", 1440))

        Assert.Equal("1/07:00", Time_and_TimeZones.FormatTime(1860, 0, 0, 0, 10080, True, 0, 0))
        Assert.Equal("07:00", Time_and_TimeZones.FormatTime(1860, 0, 0, 0, 10080, False, 0, 0))
        ' An arrival after midnight of the departure day carries "+1".
        Assert.Equal("05:00+1", Time_and_TimeZones.FormatTime(1320, 420, 0, 0, 1440, False, 0, 0))
        Assert.Equal("", Time_and_TimeZones.FormatTime(-2500, 0, 0, 0, 1440, False, 0, 0))
    End Sub

    <Fact>
    Public Sub RepeatPeriodsWrapTimesAndOrderLegs()
        Reset()
        Assert.Equal(1410, Time_and_TimeZones.NormalizeTime(-30, 1440))
        Assert.Equal(60, Time_and_TimeZones.NormalizeTime(1500, 1440))
        Assert.Equal(1500, Time_and_TimeZones.NormalizeTime(1500, 0))
        ' Weekly: minutes to the first flagged day; none flagged is a whole week; daily or less 0.
        Assert.Equal(2880, Time_and_TimeZones.MinsFromDOW({False, False, True, False, True, False, False}, 10080))
        Assert.Equal(10080, Time_and_TimeZones.MinsFromDOW({False, False, False, False, False, False, False}, 10080))
        Assert.Equal(0, Time_and_TimeZones.MinsFromDOW({False, False, True, False, False, False, False}, 1440))
        Dim dow(6) As Boolean
        Time_and_TimeZones.LegDOWFromTimeValue(3000, 10080, dow)
        Assert.Equal({False, False, True, False, False, False, False}, dow)
        Time_and_TimeZones.LegDOWFromTimeValue(300, 1440, dow)
        Assert.True(dow.All(Function(b) b))
        Time_and_TimeZones.LegDOWFromTimeValue(300, 720, dow)
        Assert.False(dow.Any(Function(b) b))

        ' A departure must come at least the minimum sit-time (5 min) after the previous arrival;
        ' a touch-and-go needs 1 min; more than half a day earlier counts as the next cycle.
        Assert.True(Time_and_TimeZones.CheckTime2Later(600, 610, 1440, False, True))
        Assert.False(Time_and_TimeZones.CheckTime2Later(600, 603, 1440, False, True))
        Assert.True(Time_and_TimeZones.CheckTime2Later(600, 603, 1440, False, False))
        Assert.True(Time_and_TimeZones.CheckTime2Later(600, 601, 1440, True, True))
        Assert.False(Time_and_TimeZones.CheckTime2Later(1439, 2, 1440, False, True))
        Assert.True(Time_and_TimeZones.CheckTime2Later(1430, 10, 1440, False, True))
        Assert.False(Time_and_TimeZones.CheckTime2Later(5000, 4400, 10080, False, False))
    End Sub

    <Fact>
    Public Sub UtcOffsetsAndSummerTimeFromTimezoneData()
        Reset()
        Dim sStd As String = "", sSum As String = ""
        Time_and_TimeZones.GetLocalTimeOffsets("United States", "NY", "New York", sStd, sSum)
        Assert.Equal({"-5", "-4"}, {sStd, sSum})
        ' No summer time in Iraq: the summer offset is the standard one.
        Time_and_TimeZones.GetLocalTimeOffsets("Iraq", "Baghdad", "Baghdad", sStd, sSum)
        Assert.Equal({"3", "3"}, {sStd, sSum})
        Dim nStd, nSum As Integer, bHas As Boolean
        listAirport.GetUTCOffset_ICAO("EGLL", nStd, nSum, bHas)
        Assert.Equal({0, 60}, {nStd, nSum})
        Assert.True(bHas)

        ' Local times: New York 10:00 is 15:00 UTC in standard time, 14:00 in summer time.
        Common.bUseLocalTime = True
        Assert.Equal(900, Time_and_TimeZones.AdjustForTimeZone_Time(600, True, -300, -240))
        Assert.Equal("10:00", Time_and_TimeZones.FormatTime(900, 0, -300, -240, 1440, False, 0, 0))
        Common.bUseSummerTime = True
        Assert.Equal(840, Time_and_TimeZones.AdjustForTimeZone_Time(600, True, -300, -240))
        Assert.Equal("11:00", Time_and_TimeZones.FormatTime(900, 0, -300, -240, 1440, False, 0, 0))
        ' Without local times the chosen zone applies to every airport.
        Common.bUseLocalTime = False
        Common.nTimeZoneOffset = 60
        Assert.Equal(540, Time_and_TimeZones.AdjustForTimeZone_Time(600, True, -300, -240))
        Assert.Equal("16:00", Time_and_TimeZones.FormatTime(900, 0, -300, -240, 1440, False, 0, 0))
        Assert.Equal(-2500, Time_and_TimeZones.AdjustForTimeZone_Time(-2500, True, 0, 0))
        Reset()
    End Sub

    <Fact>
    Public Sub DayFlagsMoveAcrossMidnightWithTheZone()
        Reset()
        Common.bUseLocalTime = True
        Dim bMon As Boolean() = {False, True, False, False, False, False, False}
        ' Monday 01:00 UTC is Sunday 20:00 in New York.
        Assert.Equal({True, False, False, False, False, False, False}, Time_and_TimeZones.AdjustForTimeZone_DOW(1500, False, -300, -240, bMon))
        ' Monday 23:00 in New York is Tuesday 04:00 UTC.
        Assert.Equal({False, False, True, False, False, False, False}, Time_and_TimeZones.AdjustForTimeZone_DOW(2820, True, -300, -240, bMon))
        Assert.Equal(bMon, Time_and_TimeZones.AdjustForTimeZone_DOW(2000, True, -300, -240, bMon))

        ' Merging the days of two legs: a day already taken is refused.
        Dim dow As Boolean() = {False, True, False, False, False, False, False}
        Dim idx As Integer() = {-1, 0, -1, -1, -1, -1, -1}
        Assert.True(Time_and_TimeZones.CombineLegDOW(dow, {False, False, False, True, False, False, False}, idx, {-1, -1, -1, 2, -1, -1, -1}))
        Assert.Equal({-1, 0, -1, 2, -1, -1, -1}, idx)
        Assert.False(Time_and_TimeZones.CombineLegDOW(dow, bMon, idx, {-1, 5, -1, -1, -1, -1, -1}))
    End Sub

End Class
