''' <summary>
''' The rules the jobs rest on: the decoder's header kinds and spike filter, the analysis' trips
''' and events, and the database round trip.
''' </summary>
Public Class RuleTests
    Public Sub New()
        Assert.NotNull(Folder)
    End Sub

    Private Shared Function Decode(bytes As Byte()) As BRARAREL.Decoder
        Dim path = IO.Path.Combine(Folder, "in", Guid.NewGuid().ToString("N") & ".sdd")
        Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        File.WriteAllBytes(path, bytes)
        Dim decoder As New BRARAREL.Decoder(path)
        decoder.decode()
        Return decoder
    End Function

    Private Shared Function Analyze(vehicle As String, samples As Integer()()) As BRARAREL.Analyze
        Dim decoder = Decode(Sdd(vehicle, #8/1/2016 8:00:00 AM#, "D001", samples))
        Dim analyzer As New BRARAREL.Analyze(decoder.records, decoder.vehicleNumber)
        Assert.True(analyzer.process())
        Return analyzer
    End Function

    ''' <summary>
    ''' A block of each other header kind, put between the trip start and the first sample, is
    ''' stepped over by its own length.
    ''' </summary>
    <Theory>
    <InlineData(&HF3, 20)>
    <InlineData(&HF5, 7)>
    <InlineData(&HF6, 4)>
    <InlineData(&HF8, 18)>
    <InlineData(&HF9, 18)>
    <InlineData(&HFD, 7)>
    <InlineData(&HFE, 8)>
    Public Sub DecoderStepsOverEachHeaderKind(header As Integer, length As Integer)
        Dim bytes = Sdd("HD-1", #8/1/2016 8:00:00 AM#, "D001", {S(20, 1500, &H81)}).ToList()
        Dim block = Enumerable.Repeat(CByte(&H12), length).ToArray()
        block(0) = CByte(header)
        If header = &HF6 Then block(1) = &H80
        bytes.InsertRange(69, block)
        Dim decoder = Decode(bytes.ToArray())
        Dim record = decoder.records(8 * 3600)
        Assert.Equal({"HD-1", "20", "1500", "1", "0", "1"}, {decoder.vehicleNumber, record.Speed.ToString(), record.RPM.ToString(), record.D0, record.D1, record.D7})
        Assert.Equal(86400, decoder.records.Count)
    End Sub

    <Fact>
    Public Sub DecoderReadsCoordinatesOfAnF7Block()
        Dim bytes = Sdd("GPS-1", #8/1/2016 8:00:00 AM#, "D001", {S(20, 1500, 1)}).ToList()
        bytes.InsertRange(69, New Byte() {&HF7, 0, &H1, &H21, &H30, &H15, 0, &H25, &H2, &H30, 0, 0, 0, 0, 0, 0, 0, 0})
        Dim record = Decode(bytes.ToArray()).records(8 * 3600)
        Assert.Equal(121.5025, CDbl(record.Longitude), 0.0001)
        Assert.Equal(25.03833, CDbl(record.Latitude), 0.0001)
    End Sub

    ''' <summary>
    ''' A jump of more than 3000 RPM or 30 km/h from the last sample keeps the last value.
    ''' </summary>
    <Theory>
    <InlineData(3700, 50, 3700, 50)>
    <InlineData(3900, 55, 800, 20)>
    Public Sub DecoderHoldsSpikes(rpm As Integer, speed As Integer, keptRpm As Integer, keptSpeed As Integer)
        Dim record = Decode(Sdd("SP-1", #8/1/2016 8:00:00 AM#, "D001", {S(20, 800, 1), S(speed, rpm, 1)})).records(8 * 3600 + 1)
        Assert.Equal({keptRpm, keptSpeed}, {record.RPM, CInt(record.Speed)})
    End Sub

    ''' <summary>
    ''' A trip opens on RPM above zero and closes on RPM 0 with D0 off; RPM 0 with D0 on keeps it.
    ''' </summary>
    <Theory>
    <InlineData(1, 1)>
    <InlineData(0, 2)>
    Public Sub TripsOpenOnRpmAndCloseWithTheEngineOff(status As Integer, trips As Integer)
        Dim analyzer = Analyze("TO-1", {S(0, 800, 1, 4), S(0, 0, status, 4), S(0, 800, 1, 4), S(0, 0, 0)})
        Assert.Equal(trips, CType(Field(analyzer, "trips"), List(Of BRARAREL.Trip)).Count)
    End Sub

    <Theory>
    <InlineData("超速", "08:00:25", 95, 90)>
    <InlineData("超轉", "08:00:25", 3500, 3000)>
    <InlineData("怠速", "08:00:00", 15, 300)>
    Public Sub EachEventKindIsFound(type As String, at As String, value As Single, reference As Single)
        Dim trip = CType(Field(Analyze("EV-1", Fixture.Trip), "trips"), List(Of BRARAREL.Trip)).Single()
        Dim found = CType(trip.events(), List(Of BRARAREL.Event)).Single(Function(e) e.type = type)
        Assert.Equal({at, value.ToString(), reference.ToString()}, {found.DateTime.ToString("HH:mm:ss"), found.value.ToString(), found.reference.ToString()})
    End Sub

    ''' <summary>
    ''' A gap in the records ends the trip with its idling still open; the next trip counts its own.
    ''' </summary>
    <Fact>
    Public Sub IdlingLeftOpenByAGapIsNotCountedIntoTheNextTrip()
        Dim decoder = Decode(Sdd("ID-1", #8/1/2016 8:00:00 AM#, "D001", {S(0, 800, 1, 14), S(0, 0, 0)}))
        decoder.records(8 * 3600 + 10) = Nothing
        Dim analyzer As New BRARAREL.Analyze(decoder.records, decoder.vehicleNumber)
        Assert.True(analyzer.process())
        Dim trips = CType(Field(analyzer, "trips"), List(Of BRARAREL.Trip))
        Assert.Equal({0, 1}, trips.Select(Function(t) CType(t.events(), List(Of BRARAREL.Event)).Count))
        Assert.Equal(4.0F, CType(trips(1).events(), List(Of BRARAREL.Event)).Single().value)
    End Sub

    ''' <summary>
    ''' The vehicle's own speed limit wins over the setting; an empty one leaves the setting.
    ''' </summary>
    <Theory>
    <InlineData("VL-1", "100", 0)>
    <InlineData("VL-2", "", 1)>
    <InlineData("VL-3", Nothing, 1)>
    Public Sub VehicleSpeedLimitDecidesOverSpeed(vehicle As String, limit As String, overSpeeds As Integer)
        Call New BRARAREL._BRARARELDataSetTableAdapters.vehiclesTableAdapter().Insert(vehicle, limit)
        Dim trip = CType(Field(Analyze(vehicle, Fixture.Trip), "trips"), List(Of BRARAREL.Trip)).Single()
        Assert.Equal(overSpeeds, CType(trip.events(), List(Of BRARAREL.Event)).Where(Function(e) e.type = "超速").Count())
    End Sub

    <Fact>
    Public Sub SavingADayAgainReplacesItsTripsAndEvents()
        Store("DB-1", #9/1/2016#)
        Store("DB-1", #9/1/2016#)
        Dim trips = Query("select * from trips where vehicle_number = ? and data_date = ?", "DB-1", #9/1/2016#)
        Assert.Equal(1, trips.Rows.Count)
        Assert.Equal({#9/1/2016 8:00:00 AM#, #9/1/2016 8:00:50 AM#}, {trips.Rows(0)("begin_at"), trips.Rows(0)("end_at")})
        Assert.Equal(0.486, CDbl(trips.Rows(0)("distance")), 3)
        Assert.Equal(3, Query("select * from events where trip_id = ?", trips.Rows(0)("id")).Rows.Count)
        Assert.Single(Query("select * from vehicles where number = ?", "DB-1").Rows)

        ' A log that runs past midnight holds a trip of each day; saving it again replaces both.
        Dim night = Decode(Sdd("DB-2", #9/1/2016 11:59:50 PM#, "D001", {S(0, 800, 1, 4), S(0, 0, 0, 5), S(0, 800, 1, 4), S(0, 0, 0)}))
        For Each time In {1, 2}
            Dim analyzer As New BRARAREL.Analyze(night.records, night.vehicleNumber)
            Assert.True(analyzer.process())
            analyzer.save()
        Next
        Assert.Equal({"2016-09-01", "2016-09-02"}, Query("select * from trips where vehicle_number = ? order by begin_at", "DB-2").Rows.Cast(Of DataRow)().Select(Function(r) CDate(r("data_date")).ToString("yyyy-MM-dd")))
    End Sub
End Class
