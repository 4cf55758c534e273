''' <summary>
''' Splits one vehicle's time-ordered records into trips, finds over-speed, over-RPM and idle events
''' inside each trip, and writes the trips and events to an OLE DB database. The constructor settles
''' the speed and RPM limits. process runs _Cal_Data, which fills the shared trips list. save then
''' reads that list, so it only has something to write after process has run. For each begin day in
''' the list, save deletes the vehicle's stored trips and events and then inserts the new ones.
''' </summary>
Public Class Analyze
    Dim records As List(Of Record)
    ''' <summary>
    ''' Filled by _Cal_Data and read by save. Nothing here clears it, so each call to process
    ''' appends to what is already there.
    ''' </summary>
    Dim trips As New List(Of Trip)
    ''' <summary>
    ''' A value of 0 means no limit has been found. In that case _Cal_Data keeps the speed limit it
    ''' was passed, which from process is this same 0, so any speed above 0 counts as over-speed.
    ''' </summary>
    Dim SpeedLimit As Integer = 0
    Dim RPMLimit As Integer = 3000
    Dim _BRARARELDataSet As New _BRARARELDataSet
    Dim VehiclesTableAdapter As New _BRARARELDataSetTableAdapters.vehiclesTableAdapter

    ''' <summary>
    ''' The speed limit is set in three steps: the default, then the setting if Val of it is
    ''' positive, then the vehicle row's speed_limit if positive. For example, a setting of "90" and
    ''' a row value of 80 give SpeedLimit 80. The vehicle is only looked up when records is not
    ''' empty.
    ''' </summary>
    Public Sub New(ByRef records As List(Of Record), ByVal VehicleNumber As String)
        Me.records = records
        If Val(My.Settings.Speed_Limit) > 0 Then
            SpeedLimit = Val(My.Settings.Speed_Limit)
        End If
        If Val(My.Settings.RPM_LIMIT) > 0 Then
            RPMLimit = Val(My.Settings.RPM_LIMIT)
        End If
        If records.Count > 0 Then
            ' Single quotes are doubled so the number can sit inside the DataTable.Select filter
            ' string. GetData loads the whole vehicles table first.
            Dim vehicles As _BRARARELDataSet.vehiclesRow() = VehiclesTableAdapter.GetData.Select("number='" & Replace(VehicleNumber, "'", "''") & "'")
            If vehicles.Length > 0 Then
                ' When several rows share the number, only the first is used.
                Dim vehicle = vehicles.First
                If Not vehicle.Isspeed_limitNull AndAlso Val(vehicle.speed_limit) > 0 Then
                    SpeedLimit = Val(vehicle.speed_limit)
                End If
            End If
        End If
    End Sub
    'Speed_Limit,RPM_Limit,Idle_Limit,Use_OverSpeed,Use_OverRPM,Use_Idle
    Function _Cal_Data(ByVal Speed_Limit As Integer, ByVal RPM_Limit As Integer, ByVal Idle_Limit As Integer, ByVal Use_OverSpeed As Boolean, ByVal Use_OverRPM As Boolean, ByVal Use_Idle As Boolean) As Boolean
        ' A positive object-level SpeedLimit overrides the argument. RPM_Limit has no such
        ' override.
        If SpeedLimit > 0 Then
            Speed_Limit = SpeedLimit
        End If
        Dim Line As Integer = 1
        Dim a As String
        Dim Count1, Count2, count_idle, Sum2 As Integer
        Dim Sum1 As Double
        Dim IsStart As Boolean
        Dim IsEventStart As Boolean = False
        Dim is_Not_IdleStart As Boolean = False
        Dim total_dist As Double = 0
        Dim total_dist_count As Integer = 0
        Dim row_last As Integer = 0

        Dim Events As New [Event]
        Dim Events1 As New [Event]
        Dim IDLE As New [Event]
        a = "000000000000"
        Dim _trip As Trip = Nothing
        ' Holds the latest non-Nothing record, so a Nothing entry can still close the trip with a
        ' real timestamp.
        Dim _lastrecord As Record
        For Each _record In records
            Application.DoEvents()
            ' A Nothing entry acts as a trip break. When no trip is open, there is nothing to
            ' break, so it is skipped.
            If _record Is Nothing AndAlso _trip Is Nothing Then
                Continue For
            End If
            If _record IsNot Nothing Then
                _lastrecord = _record
                ' A trip opens at the first record with RPM above 0 while no trip is open, and
                ' takes that record's time, driver and vehicle.
                If _record.RPM > 0 And _trip Is Nothing Then
                    _trip = New Trip
                    _trip.begin_at = _record.DateTime
                    _trip.driver_number = _record.DriverNumber
                    _trip.vehicle_number = _record.VehicleNumber
                End If

                '        '20131206   
                '        '   統計每包資料速度欄位      Speed > 0  的數量。
                '        '   計算每包資料 Speed 數值的總和。
                '        '   統計每包資料 （Speed = 0 ）＆（ RPM > 0 ) 的數量。
                If _record.Speed > 0 Then
                    Count1 = Count1 + 1
                    Sum1 = Sum1 + _record.Speed
                End If

                If _record.RPM > 0 Then
                    Count2 = Count2 + 1
                    Sum2 = Sum2 + _record.RPM
                    If _record.Speed = 0 Then
                        count_idle = count_idle + 1
                    End If
                End If
                If _trip IsNot Nothing Then
                    ' Later becomes distance as sumSpeed/3600. For example, 3600 samples at speed
                    ' 60 give 216000/3600 = 60.000.
                    _trip.sumSpeed += _record.Speed
                End If
                total_dist += _record.Speed * 10
                If _record.Speed > 0 Then
                    total_dist_count += 1
                End If

                ' An over-speed event opens at the first sample above the limit, keeps the highest
                ' speed seen, and closes at the first sample at or below the limit. With limit 80,
                ' speeds 85, 92, 88, 70 give one event timed at the 85 sample, with value 92 and
                ' reference 80.
                If Use_OverSpeed Then
                    If _record.Speed > Speed_Limit Then
                        If Events.value < _record.Speed Then
                            Events.value = _record.Speed
                        End If
                        If IsEventStart = False Then
                            Events.DateTime = _record.DateTime
                            Events.reference = Speed_Limit
                            Events.type = "超速"
                            Events.value = _record.Speed
                            IsEventStart = True
                        End If
                    Else
                        If IsEventStart Then
                            ' Closing an event needs an open trip. Without one the whole run stops
                            ' with False, and the trips added so far stay in the list.
                            If _trip Is Nothing Then
                                Return False
                            End If
                            ' A copy is stored, and a fresh Event is started so the next event
                            ' begins from an empty value.
                            _trip.addEvent(Events.Clone)
                            IsEventStart = False
                            Events = New [Event]
                        End If
                    End If
                End If
                ' Works the same way as over-speed but on RPM. Here is_Not_IdleStart marks whether
                ' an over-RPM event is open.
                If Use_OverRPM Then
                    If _record.RPM > RPM_Limit Then
                        If Events1.value < _record.RPM Then '紀錄最大值
                            Events1.value = _record.RPM
                        End If
                        If is_Not_IdleStart = False Then
                            Events1.DateTime = _record.DateTime
                            Events1.reference = RPM_Limit
                            Events1.type = "超轉"
                            Events1.value = _record.RPM
                            is_Not_IdleStart = True
                        End If
                    Else
                        If is_Not_IdleStart Then
                            If _trip Is Nothing Then
                                Return False
                            End If
                            _trip.addEvent(Events1.Clone)
                            is_Not_IdleStart = False
                            Events1 = New [Event]
                        End If
                    End If
                End If
                ' Value counts samples with RPM above 0 and speed 0. A moving sample neither adds
                ' to the count nor closes the event; only RPM 0 closes it. For example, (800,0),
                ' (800,0), (1500,20), (800,0), (0,0) give one idle event with value 3. Idle_Limit
                ' is only stored as the reference and is not compared here.
                If Use_Idle Then
                    Dim id1 As String = _record.Speed
                    Dim id2 = _record.RPM
                    If _record.RPM > 0 And _record.Speed = 0 Then
                        IDLE.value += 1
                        If IsStart = False Then
                            IDLE.DateTime = _record.DateTime
                            IDLE.type = "怠速"
                            IDLE.reference = Idle_Limit
                            IsStart = True
                        End If
                    ElseIf _record.RPM = 0 And IsStart Then
                        If _trip Is Nothing Then
                            Return False
                        End If
                        _trip.addEvent(IDLE.Clone)
                        IDLE = New [Event]
                        IsStart = False
                    End If
                End If
            Else
                _record = _record
            End If

            If _trip IsNot Nothing Then
                ' A trip ends on a Nothing entry or on a record with RPM 0 and D0 equal to "0".
                If (_record Is Nothing OrElse (_record.RPM = 0 And _record.D0 = "0")) Then
                    If (_record Is Nothing) Then
                        ' A Nothing entry is replaced by a clone of the last real record, so
                        ' end_at is that record's time. A trip can only be open after a real
                        ' record, so _lastrecord is set by then.
                        _record = _lastrecord.Clone
                    End If
                    _trip.end_at = _record.DateTime
                    _trip.distance = Math.Round(_trip.sumSpeed / 3600, 3)
                    trips.Add(_trip.Clone)

                    ' The flags are reset without adding the events that are still open, so
                    ' over-speed, over-RPM or idle runs still going at the trip's end are not
                    ' recorded.
                    IsStart = False
                    IDLE = New [Event]
                    is_Not_IdleStart = False
                    IsEventStart = False


                    _trip = Nothing
                End If
            End If
        Next
        ' A trip still open when the records run out is not added to trips.
        Return True
    End Function
    Function process()
        ' Runs the analysis with idle reference 300 and all three checks turned on.
        Return _Cal_Data(SpeedLimit, RPMLimit, 300, True, True, True)

    End Function
    Sub save()
        ' The vehicle check and the deletes use only the first trip's vehicle_number. This matches
        ' trips that were built from a single vehicle's records.
        If trips.Count > 0 Then

            Dim _trip = trips.Item(0)

            Dim vehicles = VehiclesTableAdapter.GetData
            Dim flag As Boolean = True
            'check if this vehicle has already existed
            For Each vehicle As DataRow In vehicles.Rows
                If vehicle.Item("number") = _trip.vehicle_number Then
                    flag = False
                End If
            Next
            If flag Then
                ' Adds the vehicle with an empty second column when no row has this number.
                VehiclesTableAdapter.Insert(_trip.vehicle_number, "")
            End If
            ' All statements share this connection with no transaction, so a failure partway
            ' leaves the earlier deletes and inserts applied. Finally always closes the
            ' connection.
            Dim oleConnection As New System.Data.OleDb.OleDbConnection
            oleConnection.ConnectionString = My.MySettings.Default.BRARARELConnectionString
            oleConnection.Open()
            Try
                Dim sqlstring As String
                Dim sqlcommand As Data.OleDb.OleDbCommand
                ' Every trip's begin day is cleared before inserting. Each trip is still written
                ' with its own begin date as data_date.
                For Each _d In trips.Select(Function(t) Format(t.begin_at, "yyyy-MM-dd")).Distinct()
                    ' Events are deleted first because the subquery finds them through trip ids
                    ' that the next delete removes. The day goes in as a #...# date literal.
                    sqlstring = "delete from events where trip_id in (select id from trips where vehicle_number = ? and data_date = #" & _d & "# )"
                    sqlcommand = New Data.OleDb.OleDbCommand(sqlstring, oleConnection)
                    sqlcommand.Parameters.AddWithValue("@vehicle_number", If(_trip.vehicle_number, ""))
                    sqlcommand.ExecuteNonQuery()

                    sqlstring = "delete from trips where vehicle_number = ? and data_date = #" & _d & "#"
                    sqlcommand = New Data.OleDb.OleDbCommand(sqlstring, oleConnection)
                    sqlcommand.Parameters.AddWithValue("@vehicle_number", If(_trip.vehicle_number, ""))
                    sqlcommand.ExecuteNonQuery()
                Next


                ' Reuses the _trip variable from above, which now walks every trip.
                For Each _trip In trips
                    sqlstring = "insert into trips (driver_number,vehicle_number,begin_at,end_at,distance,data_date) values ("
                    sqlstring &= "?,"
                    sqlstring &= "?,"
                    sqlstring &= "'" & Format(_trip.begin_at, "yyyy-MM-dd HH:mm:ss") & "',"
                    sqlstring &= "'" & Format(_trip.end_at, "yyyy-MM-dd HH:mm:ss") & "',"
                    sqlstring &= "'" & _trip.distance.ToString & "',"
                    sqlstring &= "'" & Format(_trip.begin_at, "yyyy-MM-dd") & "'"
                    sqlstring &= ");"
                    sqlcommand = New Data.OleDb.OleDbCommand(sqlstring, oleConnection)
                    sqlcommand.Parameters.AddWithValue("@driver_number", If(_trip.driver_number, ""))
                    sqlcommand.Parameters.AddWithValue("@vehicle_number", If(_trip.vehicle_number, ""))
                    sqlcommand.ExecuteNonQuery()

                    ' The new trip's id is read as the largest id right after the insert, so this
                    ' relies on ids growing and on no other insert landing in between.
                    sqlstring = "select MAX(id) as id from trips"
                    sqlcommand = New Data.OleDb.OleDbCommand(sqlstring, oleConnection)
                    Dim new_trip_id = sqlcommand.ExecuteScalar()
                    If _trip.events.Count > 0 Then
                        For Each _evt As [Event] In _trip.events
                            ' value is written in backticks so it is read as a column name.
                            sqlstring = "insert into events (trip_id,type,reference,`value`,event_datetime) values ("
                            sqlstring &= "'" & new_trip_id.ToString & "',"
                            sqlstring &= "?,"
                            sqlstring &= "'" & _evt.reference.ToString & "',"
                            sqlstring &= "'" & _evt.value.ToString & "',"
                            sqlstring &= "#" & Format(_evt.DateTime, "yyyy-MM-dd HH:mm:ss") & "#"
                            sqlstring &= ")"
                            sqlcommand = New Data.OleDb.OleDbCommand(sqlstring, oleConnection)
                            sqlcommand.Parameters.AddWithValue("@type", If(_evt.type, ""))
                            sqlcommand.ExecuteNonQuery()
                        Next
                    End If
                Next
            Finally
                oleConnection.Close()
            End Try
        End If
    End Sub
End Class
''' <summary>
''' Clone makes a deep copy by binary-serialising the object into memory and reading it back, so
''' every object it reaches must be serialisable.
''' </summary>
<Serializable()> _
Public Class Cloneable
    Implements ICloneable
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim s As New System.IO.MemoryStream
        Dim b As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        b.Serialize(s, Me)
        s.Seek(0, IO.SeekOrigin.Begin)
        Return b.Deserialize(s)
    End Function
End Class
