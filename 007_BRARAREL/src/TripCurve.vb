' Shows one day of a vehicle's per-second speed and RPM log as scrollable, zoomable curves, and
' prints the visible window. OpenFile decodes a file, then Inital_Trips_Curve draws the whole day
' once into four 86400-wide CurveImage objects (raw and averaged speed and RPM) and fills the trip
' summary labels. Draw_Curve then copies the slice chosen by HScrollBar1 and TrackBar1 onto a
' bitmap with axes and a time grid. Get_Span_Tick turns the track bar value into the visible width
' in seconds, and Set_ScrollBar, Time_To_Pix and Draw_Line all read that width, which keeps them
' aligned. A right-button drag picks a second, and Draw_Line shows that second's record in a
' balloon; Current_Second and Has_Show_Line carry that choice to PrintDocument1_PrintPage, which
' rebuilds the same chart at a fixed 770 by 520 size.
Imports System.Drawing.Printing

Public Class TripCurve
    ''' <summary>
    ''' the decorder of a specific CALLANIX data file
    ''' </summary>
    ''' <remarks></remarks>
    Private Data_Decoder As Decoder
    Private IO_mf As System.Drawing.Imaging.Metafile
    ''' <summary>
    ''' Whole-day curves, each 86400 units wide (one unit per second) and limit plus one high.
    ''' Inital_Trips_Curve creates them, and afterwards Draw_Curve and the print handler only read
    ''' them, choosing the raw or the AVG pair by USE_AVG_DATA.
    ''' </summary>
    Private Speed_mf As CurveImage
    Private RPM_mf As CurveImage
    Private AVGSpeed_mf As CurveImage
    Private AVGRPM_mf As CurveImage
    ''' <summary>
    ''' Top of the speed scale in km/h. A speed s is drawn at Y = 150 - s, so 0 km/h lies on the
    ''' bottom edge of the frame and 150 km/h on the top.
    ''' </summary>
    Private Speed_Limit As Integer = 150
    ''' <summary>
    ''' This is the RPM frame height, the same idea as Speed_Limit.
    ''' </summary>
    Private RPM_Limit As Integer = 15000
    ''' <summary>
    ''' Seconds in one day. This is also the X extent of every curve image, because each record is
    ''' drawn at an X equal to its index in records.
    ''' </summary>
    Private All_Data_Range As Integer = 86400

    ''' <summary>
    ''' Bitmap shown in Curve_Box. Draw_Curve disposes the previous one before making a new one at
    ''' the current box size.
    ''' </summary>
    Private BMPB As Bitmap  '顯示出的圖片
    ''' <summary>
    ''' True only after Draw_Line has finished a balloon for Current_Second. Every Draw_Curve clears
    ''' it, because the new bitmap replaces the overlay, and the print handler draws the marker only
    ''' while it is true.
    ''' </summary>
    Private Has_Show_Line As Boolean    '指示是否已顯示DEMO的行車資料的BALLOON

    ''' <summary>
    ''' Second of the day last picked with the right mouse button; the print handler reads it to
    ''' place its marker.
    ''' </summary>
    Private Current_Second As Integer = 0
    Private Current_Time As String = ""

    Private Sub TripCurve_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.VehiclesTableAdapter.Fill(Me._BRARARELDataSet.vehicles)
    End Sub


    ''' <summary>
    ''' Read by Inital_Trips_Curve while it builds the curves, and by Draw_Curve and printing when
    ''' they choose which pair to show. The averaged pair gets content only if this flag was on when
    ''' the file was opened, so F11 alone switches the display to whatever that pair holds.
    ''' </summary>
    Private USE_AVG_DATA As Boolean = False

    ''' <summary>
    ''' Shared key handler for the form's controls. F11 and F12 set the averaging flag without
    ''' redrawing. Numeric-pad plus and minus step the zoom level and then take the same path as
    ''' dragging the track bar.
    ''' </summary>
    Private Sub Listbox1_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Button1.KeyDown, ListBox1.KeyDown, DateTimePicker1.KeyDown, TrackBar1.KeyDown, Button2.KeyDown
        If e.KeyCode = Keys.F11 Then
            USE_AVG_DATA = True
        End If

        If e.KeyCode = Keys.F12 Then
            USE_AVG_DATA = False
        End If

        If e.KeyCode = Keys.Add Then
            ' Stepping up only from 7 or below keeps keyboard zoom at 8 or less; Get_Span_Tick
            ' maps level 8 to a 30 minute window.
            If TrackBar1.Value <= 7 Then
                TrackBar1.Value += 1
                ' Called directly because assigning Value from code does not raise the Scroll
                ' event.
                TrackBar1_Scroll(Nothing, Nothing)
            End If
        End If

        If e.KeyCode = Keys.Subtract Then
            If TrackBar1.Value >= 1 Then
                TrackBar1.Value -= 1
                TrackBar1_Scroll(Nothing, Nothing)

            End If
        End If
    End Sub

    Public Sub OpenFile(ByVal FileName As String)
        ' The decoder fills records. The rest of the class treats a record's index in that list as
        ' its second of the day, with Nothing for seconds that have no data.
        Data_Decoder = New Decoder(FileName)
        Data_Decoder.decode()

        ' Curves are rebuilt before the scroll and zoom state is reset, because Draw_Curve reads
        ' Speed_mf together with the scroll position.
        Inital_Trips_Curve()
        ' Zoom level 0 spans the whole day, so LargeChange is set to 86400 here by hand.
        ' Inital_Trips_Curve has just cleared Curve_Box.Image, and that makes the following
        ' Set_ScrollBar return without doing anything.
        TrackBar1.Value = 0 'fit all data in time range
        HScrollBar1.Value = 0
        HScrollBar1.LargeChange = All_Data_Range
        Set_ScrollBar()
        Draw_Curve()
    End Sub

    ''' <summary>
    ''' 初始化曲線
    ''' </summary>
    Public Sub Inital_Trips_Curve()
        Speed_mf = Nothing
        RPM_mf = Nothing
        AVGSpeed_mf = Nothing
        AVGRPM_mf = Nothing

        ' With the picture cleared, Set_ScrollBar does nothing until Draw_Curve assigns a new
        ' image.
        Curve_Box.Image = Nothing

        ' The form's device context is the reference device for the four CurveImage constructors.
        ' It is released as soon as they exist.
        Dim g As System.Drawing.Graphics = Me.CreateGraphics()
        Dim hDC As IntPtr = g.GetHdc()

        Dim StartDateTime As Date = CDate("00:00:00")
        Dim EndDateTime As Date = CDate("23:59:59")
        Dim Ws_M As New System.IO.MemoryStream()

        ' Frames are 86400 by 151 for speed and 86400 by 15001 for RPM, in pixels. One source
        ' pixel is therefore one second across and one km/h or one RPM down, and Draw_Curve relies
        ' on these sizes for its source rectangles.
        Speed_mf = New CurveImage(Ws_M, hDC, New Rectangle(0, 0, All_Data_Range, Speed_Limit + 1), System.Drawing.Imaging.MetafileFrameUnit.Pixel)
        RPM_mf = New CurveImage(Ws_M, hDC, New Rectangle(0, 0, All_Data_Range, RPM_Limit + 1), System.Drawing.Imaging.MetafileFrameUnit.Pixel)

        AVGSpeed_mf = New CurveImage(Ws_M, hDC, New Rectangle(0, 0, All_Data_Range, Speed_Limit + 1), System.Drawing.Imaging.MetafileFrameUnit.Pixel)
        AVGRPM_mf = New CurveImage(Ws_M, hDC, New Rectangle(0, 0, All_Data_Range, RPM_Limit + 1), System.Drawing.Imaging.MetafileFrameUnit.Pixel)

        g.ReleaseHdc(hDC)
        g.Dispose()

        Dim SpeedG As CurveImage = Speed_mf
        Dim RPMG As CurveImage = RPM_mf

        Dim AVGSpeedG As CurveImage = AVGSpeed_mf
        Dim AVGRPMG As CurveImage = AVGRPM_mf


        ' DrawThreshold never changes, so the Mod 8 test below passes for every record, and each
        ' non-null record becomes a vertex.
        Dim DrawThreshold As Integer = 0


        ' Previous points start on the baseline, where Y equals the limit and the value is 0.
        Dim Previous_SpeedPoint As New Point(0, Speed_Limit)
        Dim Previous_RPMPoint As New Point(0, RPM_Limit)
        Dim Previous_AVGSpeedPoint As New Point(0, Speed_Limit)
        Dim Previous_AVGRPMPoint As New Point(0, RPM_Limit)


        Dim Current_SpeedPoint As New Point(0, 0)
        Dim Current_RPMPoint As New Point(0, 0)
        Dim Current_AVGSpeedPoint As New Point(0, 0)
        Dim Current_AVGRPMPoint As New Point(0, 0)

        Dim Point_Count As Integer = 0
        ' Sum of the per-second speeds in km/h; dividing it by 3600 later gives kilometres.
        Dim Speed_total As Double
        ' RPM_N0_0_Last ends as the index of the last record with RPM above 0. RPM_N0_0_Start_i
        ' counts the records with RPM above 0, that is, the seconds the engine was running.
        Dim RPM_N0_0_Start As Long = 0
        Dim RPM_N0_0_Last As Long = 0
        Dim RPM_N0_0_Start_i As Long = 0
        Dim SecondsQueue As New SpeedQueue
        Dim RPMQueue As New RPMQueue
        Dim Current_Second_Time As String = ""
        Dim Init_Frame_Time As String = ""
        ' Stays true until the first non-null record has been drawn, because Nothing records skip
        ' the reset at the bottom of the loop.
        Dim Is_First_Second As Boolean = True

        ' i starts at -1 and is incremented before the Nothing check. It therefore stays equal to
        ' the record's position across empty seconds, and that position is the X coordinate.
        Dim i As Integer = -1
        For Each r As Record In Data_Decoder.records
            i += 1
            If r Is Nothing Then
                Continue For
            End If

            If r.RPM > 0 Then
                ' Label18 gets the time of the first record with RPM above 0, and is set only
                ' once.
                If Current_Second_Time = "" Then
                    Label18.Text = Format(r.DateTime, "HH:mm:ss")
                    Current_Second_Time = Format(r.DateTime, "HH:mm:ss")
                End If

            End If

            ' The first non-null record supplies the date and vehicle number labels;
            ' Init_Frame_Time only marks that this has been done.
            If Init_Frame_Time = "" Then
                Label43.Text = Format(r.DateTime, "yyyy-MM-dd")
                Label44.Text = r.VehicleNumber
                Init_Frame_Time = r.VehicleNumber
            End If

            If RPM_N0_0_Start < 0 Then
                If r.RPM > 0 Then
                    RPM_N0_0_Start = i
                End If
            End If

            '\\設定行駛時間
            If r.RPM > 0 Then
                RPM_N0_0_Last = i
                RPM_N0_0_Start_i += 1
            Else
                ' With averaging on, a stopped engine empties both queues. After each stop the
                ' average restarts from new samples and does not mix in the previous run.
                If USE_AVG_DATA Then
                    SecondsQueue.clear()
                    RPMQueue.clear()
                End If
            End If

            If USE_AVG_DATA Then
                SecondsQueue.enqueue(r.Speed)
                RPMQueue.enqueue(r.RPM)
            End If

            If DrawThreshold Mod 8 = 0 Or Is_First_Second Then
                Current_SpeedPoint.X = i
                Current_RPMPoint.X = i
                Current_AVGSpeedPoint.X = i
                Current_AVGRPMPoint.X = i

                ' Y is flipped from the limit: 60 km/h gives 150 - 60 = 90, and 2000 RPM gives
                ' 15000 - 2000 = 13000.
                Current_SpeedPoint.Y = Speed_Limit - (r.Speed)
                Current_RPMPoint.Y = RPM_Limit - (r.RPM)

                If USE_AVG_DATA Then
                    Current_AVGSpeedPoint.Y = Speed_Limit - SecondsQueue.avg()
                    Current_AVGRPMPoint.Y = RPM_Limit - RPMQueue.avg()
                End If


                ' Each later record joins the previous vertex, so a run of Nothing records is
                ' bridged by one straight line.
                If Not Is_First_Second Then
                    SpeedG.DrawLine(Pens.Blue, Previous_SpeedPoint.X, Previous_SpeedPoint.Y, Current_SpeedPoint.X, Current_SpeedPoint.Y)
                    RPMG.DrawLine(Pens.Black, Previous_RPMPoint.X, Previous_RPMPoint.Y, Current_RPMPoint.X, Current_RPMPoint.Y)

                    If USE_AVG_DATA Then
                        AVGSpeedG.DrawLine(Pens.Blue, Previous_AVGSpeedPoint.X, Previous_AVGSpeedPoint.Y, Current_AVGSpeedPoint.X, Current_AVGSpeedPoint.Y)
                        AVGRPMG.DrawLine(Pens.Black, Previous_AVGRPMPoint.X, Previous_AVGRPMPoint.Y, Current_AVGRPMPoint.X, Current_AVGRPMPoint.Y)
                    End If

                Else
                    ' The first drawn record has no previous point, so it draws a vertical stroke
                    ' from the baseline up to its value.
                    SpeedG.DrawLine(Pens.Blue, Current_SpeedPoint.X, Speed_Limit, Current_SpeedPoint.X, Current_SpeedPoint.Y)
                    RPMG.DrawLine(Pens.Black, Current_RPMPoint.X, RPM_Limit, Current_RPMPoint.X, Current_RPMPoint.Y)

                    If USE_AVG_DATA Then
                        AVGSpeedG.DrawLine(Pens.Blue, Current_AVGSpeedPoint.X, Speed_Limit, Current_AVGSpeedPoint.X, Current_AVGSpeedPoint.Y)
                        AVGRPMG.DrawLine(Pens.Black, Current_AVGRPMPoint.X, RPM_Limit, Current_AVGRPMPoint.X, Current_AVGRPMPoint.Y)
                    End If

                End If
                ' Point is a structure, so these assignments copy the coordinates rather than
                ' share them.
                Previous_SpeedPoint = Current_SpeedPoint
                Previous_RPMPoint = Current_RPMPoint

                If USE_AVG_DATA Then
                    Previous_AVGSpeedPoint = Current_AVGSpeedPoint
                    Previous_AVGRPMPoint = Current_AVGRPMPoint
                End If

            End If


            Speed_total += r.Speed
            Is_First_Second = False
        Next


        '        \\設定總里程數
        Dim StartTimeDifferenceSeconds As Integer = (Convert.ToDateTime("1972-09-05 00:00:00").Hour * 3600) + (Convert.ToDateTime("1972-09-05 00:00:00").Minute * 60) + (Convert.ToDateTime("1972-09-05 00:00:00").Second)
        ' TimeSpan text for a day or more starts with the day count; 86400 seconds, for example,
        ' formats as 1.00:00:00. Dropping the first two characters keeps only the time part.
        ' Example: a last running index of 63000 shows 17:30:00.
        If System.TimeSpan.FromSeconds(RPM_N0_0_Last + StartTimeDifferenceSeconds).ToString.StartsWith("1.") Then
            Me.Label19.Text = Mid(System.TimeSpan.FromSeconds(RPM_N0_0_Last + StartTimeDifferenceSeconds).ToString, 3)
        Else
            Me.Label19.Text = System.TimeSpan.FromSeconds(RPM_N0_0_Last + StartTimeDifferenceSeconds).ToString
        End If

        ' Driving time is the count of seconds with RPM above 0; 5400 such records show as
        ' 01:30:00.
        Me.Label20.Text = System.TimeSpan.FromSeconds(RPM_N0_0_Start_i).ToString
        ' Each record stands for one second at Speed km/h, so the sum divided by 3600 gives
        ' kilometres. One hour at 60 km/h adds 216000 and shows 60.000 KM.
        Me.Label21.Text = Format(Val(Speed_total / 3600), "0.000") & " KM"


        ' After the last vertex the curve drops to the baseline and runs along it to the end of
        ' the day.
        SpeedG.DrawLine(Pens.Blue, Previous_SpeedPoint.X, Speed_Limit, All_Data_Range, Speed_Limit)
        RPMG.DrawLine(Pens.Black, Previous_RPMPoint.X, RPM_Limit, All_Data_Range, RPM_Limit)

        ' Optional speed reference lines from settings are drawn in red across the whole day; a
        ' value of 90 lands at Y = 60. Only settings whose Val is above 0 are drawn.
        If Val(My.Settings.Speed_Reference_1) > 0 Then
            SpeedG.DrawLine(Pens.Red, 0, Speed_Limit - Integer.Parse(My.Settings.Speed_Reference_1), All_Data_Range, Speed_Limit - Integer.Parse(My.Settings.Speed_Reference_1))
        End If
        If Val(My.Settings.Speed_Reference_2) > 0 Then
            SpeedG.DrawLine(Pens.Red, 0, Speed_Limit - Integer.Parse(My.Settings.Speed_Reference_2), All_Data_Range, Speed_Limit - Integer.Parse(My.Settings.Speed_Reference_2))
        End If


        If USE_AVG_DATA Then
            AVGSpeedG.DrawLine(Pens.Blue, Previous_AVGSpeedPoint.X, Speed_Limit, All_Data_Range, Speed_Limit)
            AVGRPMG.DrawLine(Pens.Black, Previous_AVGRPMPoint.X, RPM_Limit, All_Data_Range, RPM_Limit)
        End If

        SpeedG.Dispose()
        RPMG.Dispose()

        AVGSpeedG.Dispose()
        AVGRPMG.Dispose()


    End Sub

    ''' <summary>
    ''' Fits the scroll bar to the zoom level. LargeChange is the visible window in seconds and
    ''' SmallChange a tenth of it. Value is pulled back so the window ends within the curve width;
    ''' at level 7, for example, LargeChange is 3600, SmallChange is 360, and a Value of 84000
    ''' becomes width minus 3600.
    ''' </summary>
    Public Sub Set_ScrollBar()
        If Curve_Box.Image Is Nothing Then Exit Sub

        HScrollBar1.Minimum = 0
        HScrollBar1.LargeChange = Get_Span_Tick()
        HScrollBar1.SmallChange = CInt(Get_Span_Tick() / 10)
        If HScrollBar1.Value + HScrollBar1.LargeChange > Speed_mf.Width Then HScrollBar1.Value = Speed_mf.Width - HScrollBar1.LargeChange
    End Sub


    ''' <summary>
    ''' Renders the visible slice. The source rectangle starts at HScrollBar1.Value, spans
    ''' Get_Span_Tick seconds and covers the full curve height. It is stretched into the plot area,
    ''' which is the box less 30 pixels at the left and right, 20 at the top and 21 at the bottom.
    ''' </summary>
    Public Sub Draw_Curve()
        Has_Show_Line = False
        If Speed_mf Is Nothing Then Exit Sub

        If BMPB IsNot Nothing Then BMPB.Dispose()

        BMPB = New Bitmap(Curve_Box.Width, Curve_Box.Height)
        Dim BMPBG As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(BMPB)

        ' Speed and RPM are drawn into the same rectangle, each scaled from its own frame height,
        ' so both fill the plot area with different vertical scales.
        If USE_AVG_DATA Then
            BMPBG.DrawImage(AVGSpeed_mf, New Rectangle(30, 20, Curve_Box.Right - 60, Curve_Box.Bottom - 41), New Rectangle(HScrollBar1.Value, 0, Get_Span_Tick(), Speed_Limit + 1), GraphicsUnit.Pixel)
            BMPBG.DrawImage(AVGRPM_mf, New Rectangle(30, 20, Curve_Box.Right - 60, Curve_Box.Bottom - 41), New Rectangle(HScrollBar1.Value, 0, Get_Span_Tick(), RPM_Limit + 1), GraphicsUnit.Pixel)
        Else
            BMPBG.DrawImage(Speed_mf, New Rectangle(30, 20, Curve_Box.Right - 60, Curve_Box.Bottom - 41), New Rectangle(HScrollBar1.Value, 0, Get_Span_Tick(), Speed_Limit + 1), GraphicsUnit.Pixel)
            BMPBG.DrawImage(RPM_mf, New Rectangle(30, 20, Curve_Box.Right - 60, Curve_Box.Bottom - 41), New Rectangle(HScrollBar1.Value, 0, Get_Span_Tick(), RPM_Limit + 1), GraphicsUnit.Pixel)
        End If

        Dim LinePen As New Pen(Color.Gray)
        LinePen.Width = 1.0F

        Dim HLinePen As New Pen(Color.Gray)
        HLinePen.Width = 1.0F

        'Set the style of D dash
        HLinePen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        HLinePen.DashPattern = New Single() {3, 3, 3, 3}

        BMPBG.DrawLine(LinePen, 30, 20, Curve_Box.Right - 30, 20)
        BMPBG.DrawLine(LinePen, 30, Curve_Box.Bottom - 21, Curve_Box.Right - 30, Curve_Box.Bottom - 21)

        BMPBG.DrawLine(LinePen, 30, 20, 30, Curve_Box.Bottom - 21)
        BMPBG.DrawLine(LinePen, Curve_Box.Right - 30, 20, Curve_Box.Right - 30, Curve_Box.Bottom - 21)

        'draw speed axis text - Left
        Dim myPoints(3) As PointF
        ' Fills a 30-pixel white strip at the left edge behind the speed labels.
        myPoints(0).X = 0
        myPoints(0).Y = 0
        myPoints(1).X = 29
        myPoints(1).Y = 0
        myPoints(2).X = 29
        myPoints(2).Y = Curve_Box.Height
        myPoints(3).X = 0
        myPoints(3).Y = Curve_Box.Height

        BMPBG.FillPolygon(Brushes.White, myPoints)

        ''''''''draw speed axis right


        myPoints(0).X = Curve_Box.Right - 29
        myPoints(0).Y = 0
        myPoints(1).X = Curve_Box.Right
        myPoints(1).Y = 0
        myPoints(2).X = Curve_Box.Right
        myPoints(2).Y = Curve_Box.Height
        myPoints(3).X = Curve_Box.Right - 29
        myPoints(3).Y = Curve_Box.Height


        ' Both scales are split into 30 steps of the plot height: each speed step is 150 / 30 = 5
        ' km/h and each RPM step is 15000 / 30 = 500 RPM.
        Dim PPV As Double = (Curve_Box.Bottom - 41) / 30
        Dim RPMPPV As Double = (Curve_Box.Bottom - 41) / 30

        '左邊速度
        '右邊RPM
        Dim TextFont As Font = New Font("Times New Roman", 14, FontStyle.Regular)
        Dim Drawformat As New StringFormat()
        Drawformat.FormatFlags = StringFormatFlags.DirectionVertical
        Drawformat.Alignment = StringAlignment.Center

        Dim i As Integer
        ' Speed ticks sit at the 29 inner steps. Even steps are labelled 150 - 5i, so i = 2 shows
        ' 140 and i = 28 shows 10.
        For i = 1 To 29
            ' PPV * i is reduced to a whole pixel by the integer division by 1 before 20 is added.
            BMPBG.DrawLine(LinePen, 30, 20 + PPV * i \ 1, 30 - 3, 20 + PPV * i \ 1)

            If i Mod 2 = 0 Then
                BMPBG.DrawString(CType((Speed_Limit) - ((10 * i) / 2), String), TextFont, Brushes.Black, 10, 20 + PPV * i \ 1, Drawformat)

            End If

        Next

        ' RPM labels and dashed grid lines appear on every fourth step, labelled 15000 - 500i, so
        ' i = 4 shows 13000 and i = 28 shows 1000.
        For i = 1 To 29
            BMPBG.DrawLine(LinePen, Curve_Box.Right - 30, 20 + RPMPPV * i \ 1, Curve_Box.Right - 30 + 3, 20 + RPMPPV * i \ 1)

            If i Mod 4 = 0 Then
                BMPBG.DrawString(CType(((RPM_Limit) - 1000 * i / 2), String), TextFont, Brushes.Black, Curve_Box.Right - 30, 20 + RPMPPV * i \ 1, Drawformat)
                BMPBG.DrawLine(HLinePen, 0 + 30, 20 + RPMPPV * i \ 1, Curve_Box.Right - 30, 20 + RPMPPV * i \ 1)
            End If
        Next

        ' Time grid spacing per zoom level. Level 0, the full day, gets a line every 4 hours, and
        ' level 7, a one-hour window, gets one every 10 minutes.
        Dim TimeUnitSeconds As Integer = 3600 * 2
        Select Case TrackBar1.Value
            Case 0
                TimeUnitSeconds = 3600 * 4
            Case 1
                TimeUnitSeconds = 3600 * 2
            Case 2
                TimeUnitSeconds = 3600 * 1
            Case 3
                TimeUnitSeconds = 3600 * 1
            Case 4
                TimeUnitSeconds = 3600 / 2
            Case 5
                TimeUnitSeconds = 3600 / 2
            Case 6
                TimeUnitSeconds = 3600 / 3
            Case 7
                TimeUnitSeconds = 3600 / 6 '10分
            Case 8
                TimeUnitSeconds = 300  '每5
            Case 9
                TimeUnitSeconds = 120
            Case 10
                TimeUnitSeconds = 120
            Case 11
                TimeUnitSeconds = 120 * 10  '20分
            Case 12
                TimeUnitSeconds = 60 * 10
            Case 13
                TimeUnitSeconds = 60 * 10
            Case 14
                TimeUnitSeconds = 60 * 10
            Case 15
                TimeUnitSeconds = 60 * 10
        End Select


        '畫下面的時間
        Dim TimeTextPos As Integer


        ' The offset stays 0, so the labels are plain times measured from midnight.
        Dim StartTimeDifferenceSeconds As Integer = 0


        ' Clearing the vertical flag makes the time labels horizontal and centred on their grid
        ' lines.
        Drawformat.FormatFlags = 0


        Drawformat.Alignment = StringAlignment.Center

        HLinePen.Color = Color.Red

        Dim TimeText As String
        ' MaxUnit is the number of grid steps in the day, e.g. 86400 / 14400 = 6 at level 0. Only
        ' the steps that land strictly inside the frame are drawn.
        Dim MaxUnit As Integer = CInt(All_Data_Range / TimeUnitSeconds)


        For i = 0 To MaxUnit
            ' Example with Curve_Box.Right at 1000 and a full-day window starting at 0: second
            ' 14400 maps to 14400 * 940 / 86400 + 30, which rounds to 187.
            TimeTextPos = Time_To_Pix(i * TimeUnitSeconds)
            If TimeTextPos > 29 AndAlso TimeTextPos < Curve_Box.Right - 29 Then
                ' The end of the day formats as 1.00:00:00 and is labelled 0.
                If System.TimeSpan.FromSeconds(i * TimeUnitSeconds).ToString = "1.00:00:00" Then
                    TimeText = CType(0, String)
                    BMPBG.DrawString(TimeText, TextFont, Brushes.Black, TimeTextPos, Curve_Box.Bottom - 20, Drawformat)
                Else
                    If System.TimeSpan.FromSeconds(i * TimeUnitSeconds + StartTimeDifferenceSeconds).ToString.StartsWith("1.") Then
                        TimeText = Mid(System.TimeSpan.FromSeconds(i * TimeUnitSeconds + StartTimeDifferenceSeconds).ToString, 3)
                        BMPBG.DrawString(TimeText, TextFont, Brushes.Black, TimeTextPos, Curve_Box.Bottom - 20, Drawformat)
                    Else
                        TimeText = System.TimeSpan.FromSeconds(i * TimeUnitSeconds + StartTimeDifferenceSeconds).ToString("hh\:mm")
                        BMPBG.DrawString(TimeText, TextFont, Brushes.Black, TimeTextPos, Curve_Box.Bottom - 20, Drawformat)
                    End If

                End If

                BMPBG.DrawLine(HLinePen, TimeTextPos, 20, TimeTextPos, Curve_Box.Bottom - 21)
            End If
        Next

        Curve_Box.Image = Nothing
        Curve_Box.Image = BMPB
        Curve_Box.Update()
        BMPBG.Dispose()
        LinePen.Dispose()
        HLinePen.Dispose()
        TextFont.Dispose()
        Drawformat.Dispose()
    End Sub

    ''' <summary>
    ''' Maps a second of the day to an X position in Curve_Box. It uses LargeChange as the window
    ''' width, and Set_ScrollBar keeps LargeChange equal to Get_Span_Tick. The mapping is the
    ''' inverse of the one in Draw_Line, so the scroll position itself lands at X 30.
    ''' </summary>
    Function Time_To_Pix(ByVal Current_Second As Integer) As Integer
        Dim SPP As Double = (Curve_Box.Right - 60) / HScrollBar1.LargeChange
        Return CType((Current_Second - HScrollBar1.Value) * SPP + 30, Integer)
    End Function

    ''' <summary>
    ''' Same mapping for the printed bitmap, whose width is _printWidth rather than the box width.
    ''' </summary>
    Function Print_Time_To_Pix(ByVal Current_Second As Integer) As Integer
        Dim SPP As Double = (_printWidth - 60) / HScrollBar1.LargeChange
        Return CType((Current_Second - HScrollBar1.Value) * SPP + 30, Integer)
    End Function

    Private Sub HScrollBar1_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar1.Scroll
        Draw_Curve()
    End Sub

    ''' <summary>
    ''' The scroll bar must be resized before the redraw, because Draw_Curve reads both its Value
    ''' and Get_Span_Tick.
    ''' </summary>
    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        Set_ScrollBar()
        Draw_Curve()
    End Sub

    Private Sub Curve_Box_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Curve_Box.MouseDown
        ' Both a right-button press and a right-button drag move the marker.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Draw_Line(e)
        End If
    End Sub

    Private Sub Curve_Box_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Curve_Box.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Right Then Draw_Line(e)
    End Sub

    ''' <summary>
    ''' Turns a mouse X into a second of the day. It draws a red line at the pointer straight onto
    ''' the control, then a balloon with that second's record. The overlay is not part of BMPB, so
    ''' the Refresh below first removes the previous overlay.
    ''' </summary>
    Public Sub Draw_Line(ByVal e As MouseEventArgs)
        If Data_Decoder Is Nothing OrElse Data_Decoder.records.Count = 0 Then Return
        If e.Y < 0 Or e.Y > Curve_Box.Bottom Then Return

        Dim SPP As Double = All_Data_Range / (TrackBar1.Value + 1) / (Curve_Box.Right - 60)

        ' Seconds per pixel in the current window. With a 3600 second window and Right at 1000,
        ' SPP is 3600 / 940. A click at X 500 with scroll 28800 then gives 28800 + 470 * 3600 /
        ' 940 = 30600, that is 08:30:00.
        SPP = Get_Span_Tick() / (Curve_Box.Right - 60)


        Dim New_Second As Integer = CType(HScrollBar1.Value + (e.X - 30) * SPP, Integer)
        ' Clicks left of the frame or past the end of the day are ignored and keep the previous
        ' selection.
        If New_Second >= All_Data_Range OrElse New_Second < 0 Then Return
        Current_Second = New_Second
        ' Stays false until the balloon is fully drawn, so choosing a second without a record
        ' leaves printing without a marker.
        Has_Show_Line = False
        Current_Time = System.TimeSpan.FromSeconds(Current_Second).ToString

        Curve_Box.Refresh()
        Dim Curve_Box_G As System.Drawing.Graphics = Curve_Box.CreateGraphics()
        Curve_Box_G.DrawLine(Pens.Red, e.X, 0, e.X, Curve_Box.Height)

        Dim InfoBalloon As New Rectangle()
        InfoBalloon.Width = 150
        InfoBalloon.Height = 125
        ' The balloon is 150 by 125. It flips to the left of the line when it would pass the right
        ' edge. Vertically it moves above the pointer near the bottom and sits at the pointer's
        ' level near the top; otherwise it is centred on the pointer.
        If e.X > Curve_Box.Right - InfoBalloon.Width - 2 Then
            InfoBalloon.X = e.X - InfoBalloon.Width - 2
        Else
            InfoBalloon.X = e.X + 2
        End If

        If e.Y > (Curve_Box.Bottom - (InfoBalloon.Height / 2)) Then
            InfoBalloon.Y = e.Y - InfoBalloon.Height
        Else
            If e.Y - (InfoBalloon.Height / 2) < 10 Then
                InfoBalloon.Y = e.Y
            Else
                InfoBalloon.Y = e.Y - (InfoBalloon.Height / 2)
            End If
        End If

        If Current_Second > All_Data_Range Then Exit Sub

        ' The record is looked up by an index equal to the chosen second. Nothing means that
        ' second has no data, and the method stops once the red line is drawn.
        Dim r As Record = Data_Decoder.records.Item(Current_Second)
        If r Is Nothing Then
            Curve_Box_G.Dispose()
            Return
        End If
        Curve_Box_G.DrawRectangle(Pens.Black, InfoBalloon)

        Dim ItemFont As Font = New Font("Times New Roman", 8, FontStyle.Regular)
        Dim StartTimeDifferenceSeconds As Integer = 0
        Dim TimeText As String
        If System.TimeSpan.FromSeconds(Current_Second + StartTimeDifferenceSeconds).ToString.StartsWith("1.") Then
            TimeText = Mid(System.TimeSpan.FromSeconds(Current_Second + StartTimeDifferenceSeconds).ToString, 3)

            Curve_Box_G.DrawString("時間 : " & TimeText, ItemFont, Brushes.Black, InfoBalloon.X + 5, InfoBalloon.Y + 5)

        Else
            TimeText = System.TimeSpan.FromSeconds(Current_Second + StartTimeDifferenceSeconds).ToString

            Curve_Box_G.DrawString("時間 : " & TimeText, ItemFont, Brushes.Black, InfoBalloon.X + 5, InfoBalloon.Y + 5)

        End If

        ' Speed and RPM go in the first rows, then eight status flags in two columns of four. A
        ' flag whose text is 1 is drawn in blue as ON; any other value is drawn in black as OFF.
        Curve_Box_G.DrawString("車速 : " & r.Speed & " Km/hr", ItemFont, Brushes.Black, InfoBalloon.X + 5, InfoBalloon.Y + 20)
        Curve_Box_G.DrawString("轉速 : " & r.RPM & " RPM", ItemFont, Brushes.Black, InfoBalloon.X + 5, InfoBalloon.Y + 35)

        If r.D0 = "1" Then Curve_Box_G.DrawString("啟動 : ON", ItemFont, Brushes.Blue, InfoBalloon.X + 5, InfoBalloon.Y + 65) Else Curve_Box_G.DrawString("啟動 : OFF", ItemFont, Brushes.Black, InfoBalloon.X + 5, InfoBalloon.Y + 65)

        If r.D1 = "1" Then Curve_Box_G.DrawString("前門 : ON", ItemFont, Brushes.Blue, InfoBalloon.X + 5, InfoBalloon.Y + 80) Else Curve_Box_G.DrawString("前門 : OFF", ItemFont, Brushes.Black, InfoBalloon.X + 5, InfoBalloon.Y + 80)
        If r.D2 = "1" Then Curve_Box_G.DrawString("後門 : ON", ItemFont, Brushes.Blue, InfoBalloon.X + 5, InfoBalloon.Y + 95) Else Curve_Box_G.DrawString("後門 : OFF", ItemFont, Brushes.Black, InfoBalloon.X + 5, InfoBalloon.Y + 95)
        If r.D3 = "1" Then Curve_Box_G.DrawString("左燈 : ON", ItemFont, Brushes.Blue, InfoBalloon.X + 5, InfoBalloon.Y + 110) Else Curve_Box_G.DrawString("左燈 : OFF", ItemFont, Brushes.Black, InfoBalloon.X + 5, InfoBalloon.Y + 110)

        If r.D4 = "1" Then Curve_Box_G.DrawString("右燈 : ON", ItemFont, Brushes.Blue, InfoBalloon.X + 85, InfoBalloon.Y + 65) Else Curve_Box_G.DrawString("右燈 : OFF", ItemFont, Brushes.Black, InfoBalloon.X + 85, InfoBalloon.Y + 65)
        If r.D5 = "1" Then Curve_Box_G.DrawString("近燈 : ON", ItemFont, Brushes.Blue, InfoBalloon.X + 85, InfoBalloon.Y + 80) Else Curve_Box_G.DrawString("近燈 : OFF", ItemFont, Brushes.Black, InfoBalloon.X + 85, InfoBalloon.Y + 80)
        If r.D6 = "1" Then Curve_Box_G.DrawString("遠燈 : ON", ItemFont, Brushes.Blue, InfoBalloon.X + 85, InfoBalloon.Y + 95) Else Curve_Box_G.DrawString("遠燈 : OFF", ItemFont, Brushes.Black, InfoBalloon.X + 85, InfoBalloon.Y + 95)
        If r.D7 = "1" Then Curve_Box_G.DrawString("煞車 : ON", ItemFont, Brushes.Blue, InfoBalloon.X + 85, InfoBalloon.Y + 110) Else Curve_Box_G.DrawString("煞車 : OFF", ItemFont, Brushes.Black, InfoBalloon.X + 85, InfoBalloon.Y + 110)


        ItemFont.Dispose()
        Curve_Box_G.Dispose()
        Has_Show_Line = True
        Curve_Box.Update()
    End Sub

    Private Sub Curve_Box_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Curve_Box.MouseWheel
        ' Wheel up moves one window earlier and wheel down one window later, clamped to the day.
        ' At level 7 with Value 84000, wheel down sets 86400 - 3600 = 82800.
        If e.Delta > 0 Then
            If HScrollBar1.Value - HScrollBar1.LargeChange > 0 Then
                HScrollBar1.Value = HScrollBar1.Value - HScrollBar1.LargeChange
            Else
                HScrollBar1.Value = 0
            End If
            Draw_Curve()
        Else
            If HScrollBar1.Value + HScrollBar1.LargeChange < All_Data_Range Then       '86400 = 每天秒數
                HScrollBar1.Value = HScrollBar1.Value + HScrollBar1.LargeChange
            Else
                HScrollBar1.Value = All_Data_Range - HScrollBar1.LargeChange
            End If
            Draw_Curve()
        End If
    End Sub

    Private Sub Curve_Box_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Curve_Box.SizeChanged
        ' Resizing rebuilds the bitmap at the new box size.
        Draw_Curve()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Draw_Curve()
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Draw_Curve()
    End Sub

    ''' <summary>
    ''' Visible window in seconds for each zoom level, from the whole day at level 0 down to 10
    ''' minutes at level 9; any other value returns 0.
    ''' </summary>
    Public Function Get_Span_Tick() As Integer
        Select Case TrackBar1.Value
            Case 0
                Return All_Data_Range
            Case 1
                Return 60 * 60 * 12
            Case 2
                Return 60 * 60 * 8
            Case 3
                Return 60 * 60 * 6
            Case 4
                Return 60 * 60 * 4
            Case 5
                Return 60 * 60 * 3
            Case 6
                Return 60 * 60 * 2
            Case 7
                Return 60 * 60 * 1
            Case 8
                Return 60 * 30
            Case 9
                Return 60 * 10
        End Select
        Return 0
    End Function


    ''' <summary>
    ''' Looks for the selected vehicle's file for the picked date under Storage_Path\Backup. It
    ''' tries a yyyy-MM subfolder first, holding yyyy-MM-dd plus the vehicle plus .SDD, then the
    ''' same name directly in Backup. It shows a message if neither file exists.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If ListBox1.SelectedItems.Count > 0 Then
            Dim FolderName As String = My.Settings.Storage_Path & "\Backup\" & Format(DateTimePicker1.Value, "yyyy-MM") & "\"
            Dim FileName As String = FolderName & Format(DateTimePicker1.Value, "yyyy-MM-dd") & " " & ListBox1.SelectedValue & ".SDD"
            If Not My.Computer.FileSystem.FileExists(FileName) Then
                FileName = My.Settings.Storage_Path & "\Backup\" & Format(DateTimePicker1.Value, "yyyy-MM-dd") & " " & ListBox1.SelectedValue & ".SDD"
                If Not My.Computer.FileSystem.FileExists(FileName) Then
                    MessageBox.Show("檔案不存在")
                    Exit Sub
                End If
            End If
            OpenFile(FileName)
        End If
    End Sub

    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        Draw_Curve()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' Sets a landscape page with 1.5 inch margins (Margins are in hundredths of an inch) and
        ' its origin at the margins. It then opens a preview, which raises PrintPage to render the
        ' chart.
        PrintDocument1.DefaultPageSettings.Landscape = True

        Dim Margins As New System.Drawing.Printing.Margins(150, 150, 150, 150)
        PrintDocument1.DefaultPageSettings.Margins = Margins
        PrintDocument1.OriginAtMargins = True
        PrintDocument1.DocumentName = "Form2"

        PrintPreviewDialog1 = New PrintPreviewDialog
        PrintPreviewDialog1.Document = PrintDocument1
        PrintPreviewDialog1.Show()
    End Sub

    ''' <summary>
    ''' 可調整的列印寬度
    ''' </summary>
    ''' <remarks></remarks>
    Private _printWidth As Integer = 770
    ''' <summary>
    ''' Redraws the chart into its own 770 by 520 bitmap, which hides the BMPB field, using the
    ''' screen's layout, scroll position and zoom. It adds the marker if one is showing and puts a
    ''' vehicle and date heading above it. Only one page is produced.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        If Speed_mf Is Nothing Then Exit Sub

        Dim BMPB As New Bitmap(_printWidth, 520)
        Dim BMPBG As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(BMPB)

        ' A new Bitmap starts transparent, so it is filled white before the curves go in.
        BMPBG.FillRectangle(Brushes.White, 0, 0, _printWidth, 520)
        If USE_AVG_DATA Then
            BMPBG.DrawImage(AVGSpeed_mf, New Rectangle(30, 20, BMPB.Width - 60, BMPB.Height - 41), New Rectangle(HScrollBar1.Value, 0, Get_Span_Tick(), Speed_Limit + 1), GraphicsUnit.Pixel)
            BMPBG.DrawImage(AVGRPM_mf, New Rectangle(30, 20, BMPB.Width - 60, BMPB.Height - 41), New Rectangle(HScrollBar1.Value, 0, Get_Span_Tick(), RPM_Limit + 1), GraphicsUnit.Pixel)
        Else
            BMPBG.DrawImage(Speed_mf, New Rectangle(30, 20, BMPB.Width - 60, BMPB.Height - 41), New Rectangle(HScrollBar1.Value, 0, Get_Span_Tick(), Speed_Limit + 1), GraphicsUnit.Pixel)
            BMPBG.DrawImage(RPM_mf, New Rectangle(30, 20, BMPB.Width - 60, BMPB.Height - 41), New Rectangle(HScrollBar1.Value, 0, Get_Span_Tick(), RPM_Limit + 1), GraphicsUnit.Pixel)
        End If


        Dim LinePen As New Pen(Color.Gray)
        LinePen.Width = 1.0F

        Dim HLinePen As New Pen(Color.Gray)
        HLinePen.Width = 1.0F

        'Set the style of D dash
        HLinePen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        HLinePen.DashPattern = New Single() {3, 3, 3, 3}

        BMPBG.DrawLine(LinePen, 30, 20, BMPB.Width - 30, 20)
        BMPBG.DrawLine(LinePen, 30, BMPB.Height - 21, BMPB.Width - 30, BMPB.Height - 21)

        BMPBG.DrawLine(LinePen, 30, 20, 30, BMPB.Height - 21)
        BMPBG.DrawLine(LinePen, BMPB.Width - 30, 20, BMPB.Width - 30, BMPB.Height - 21)

        'draw speed axis text - Left
        Dim myPoints(3) As PointF
        myPoints(0).X = 0
        myPoints(0).Y = 0
        myPoints(1).X = 29
        myPoints(1).Y = 0
        myPoints(2).X = 29
        myPoints(2).Y = BMPB.Height
        myPoints(3).X = 0
        myPoints(3).Y = BMPB.Height

        BMPBG.FillPolygon(Brushes.White, myPoints)

        ''''''''draw speed axis right


        myPoints(0).X = BMPB.Width - 29
        myPoints(0).Y = 0
        myPoints(1).X = BMPB.Width
        myPoints(1).Y = 0
        myPoints(2).X = BMPB.Width
        myPoints(2).Y = BMPB.Height
        myPoints(3).X = BMPB.Width - 29
        myPoints(3).Y = BMPB.Height


        Dim PPV As Double = (BMPB.Height - 41) / 30
        Dim RPMPPV As Double = (BMPB.Height - 41) / 30

        '左邊速度
        '右邊RPM
        Dim TextFont As Font = New Font("Times New Roman", 14, FontStyle.Regular)
        Dim Drawformat As New StringFormat()
        Drawformat.FormatFlags = StringFormatFlags.DirectionVertical
        ' This assignment replaces the vertical flag set just before. The left labels are
        ' therefore drawn with only the right-to-left flag and near alignment, at X 30 and 10
        ' pixels above their tick.
        Drawformat.FormatFlags = StringFormatFlags.DirectionRightToLeft
        Drawformat.Alignment = StringAlignment.Near

        Dim i As Integer
        For i = 1 To 29
            BMPBG.DrawLine(LinePen, 30, 20 + PPV * i \ 1, 30 - 3, 20 + PPV * i \ 1)

            If i Mod 2 = 0 Then
                BMPBG.DrawString(CType((Speed_Limit) - ((10 * i) / 2), String), TextFont, Brushes.Black, 30, 10 + PPV * i \ 1, Drawformat)

            End If

        Next
        ' Vertical text is restored for the RPM labels on the right.
        Drawformat.FormatFlags = StringFormatFlags.DirectionVertical
        Drawformat.Alignment = StringAlignment.Center


        For i = 1 To 29
            BMPBG.DrawLine(LinePen, BMPB.Width - 30, 20 + RPMPPV * i \ 1, BMPB.Width - 30 + 3, 20 + RPMPPV * i \ 1)

            If i Mod 4 = 0 Then
                BMPBG.DrawString(CType(((RPM_Limit) - 1000 * i / 2), String), TextFont, Brushes.Black, BMPB.Width - 30, 20 + RPMPPV * i \ 1, Drawformat)
                BMPBG.DrawLine(HLinePen, 0 + 30, 20 + RPMPPV * i \ 1, BMPB.Width - 30, 20 + RPMPPV * i \ 1)
            End If
        Next

        Dim TimeUnitSeconds As Integer = 3600 * 2
        Select Case TrackBar1.Value
            Case 0
                TimeUnitSeconds = 3600 * 4
            Case 1
                TimeUnitSeconds = 3600 * 2
            Case 2
                TimeUnitSeconds = 3600 * 1
            Case 3
                TimeUnitSeconds = 3600 * 1
            Case 4
                TimeUnitSeconds = 3600 / 2
            Case 5
                TimeUnitSeconds = 3600 / 2
            Case 6
                TimeUnitSeconds = 3600 / 3
            Case 7
                TimeUnitSeconds = 3600 / 6
            Case 8
                TimeUnitSeconds = 300
            Case 9
                TimeUnitSeconds = 120
            Case 10
                TimeUnitSeconds = 120
            Case 11
                TimeUnitSeconds = 120 * 10
            Case 12
                TimeUnitSeconds = 60 * 10
            Case 13
                TimeUnitSeconds = 60 * 10
            Case 14
                TimeUnitSeconds = 60 * 10
            Case 15
                TimeUnitSeconds = 60 * 10
        End Select


        '畫下面的時間
        Dim TimeTextPos As Integer

        Drawformat.FormatFlags = 0
        Drawformat.Alignment = StringAlignment.Center

        HLinePen.Color = Color.Red

        Dim TimeText As String
        Dim MaxUnit As Integer = CInt(All_Data_Range / TimeUnitSeconds)


        For i = 0 To MaxUnit
            TimeTextPos = Print_Time_To_Pix(i * TimeUnitSeconds)
            If TimeTextPos > 29 AndAlso TimeTextPos < BMPB.Width - 29 Then
                ' Printed labels use hh:mm throughout, and the end of the day is shown as 00:00.
                If System.TimeSpan.FromSeconds(i * TimeUnitSeconds).ToString = "1.00:00:00" Then
                    TimeText = "00:00"
                    BMPBG.DrawString(TimeText, TextFont, Brushes.Black, TimeTextPos, BMPB.Height - 20, Drawformat)
                Else
                    TimeText = System.TimeSpan.FromSeconds(i * TimeUnitSeconds).ToString("hh\:mm")
                    BMPBG.DrawString(TimeText, TextFont, Brushes.Black, TimeTextPos, BMPB.Height - 20, Drawformat)
                End If

                BMPBG.DrawLine(HLinePen, TimeTextPos, 20, TimeTextPos, BMPB.Height - 21)
            End If
        Next

        ' The marker is added only while the screen shows one, so the printout matches the last
        ' right-button selection.
        If Has_Show_Line Then Print_Draw_Line(Current_Second, BMPB)
        Drawformat.Alignment = StringAlignment.Center


        ' The chart sits 20 units inside the margin origin; the heading is centred at X 385 above
        ' it.
        e.Graphics.DrawImage(BMPB, 20, 20)

        TextFont.Dispose()
        TextFont = New Font("Times New Roman", 20, FontStyle.Regular)

        e.Graphics.DrawString("車號 : " & Label44.Text & "　　日期 : " & Label43.Text, TextFont, Brushes.Black, 385, 3, Drawformat)

        e.HasMorePages = False
        BMPBG.Dispose()
        LinePen.Dispose()
        HLinePen.Dispose()
        TextFont.Dispose()
        Drawformat.Dispose()
        BMPB.Dispose()
    End Sub


    ''' <summary>
    ''' Draws the selected second's red line and info balloon onto the printed bitmap. It uses the
    ''' print mapping, so the line falls at the same time position as the screen marker. The balloon
    ''' is fixed at Y 20 and, as on screen, flips left near the right edge.
    ''' </summary>
    Sub Print_Draw_Line(ByVal Current_Second As Long, ByRef BMPB As Bitmap)
        If Not (Data_Decoder.records.Count > 0) Then Return

        Dim SPP As Double = All_Data_Range / (TrackBar1.Value + 1) / (BMPB.Width - 60)
        Dim BMPB_1_G As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(BMPB)


        Dim Line_X As Point
        Line_X.X = Print_Time_To_Pix(Current_Second)

        BMPB_1_G.DrawLine(Pens.Red, Line_X.X, 0, Line_X.X, BMPB.Height)

        Dim InfoBalloon As New Rectangle()
        InfoBalloon.Width = 150
        InfoBalloon.Height = 125
        If Line_X.X > BMPB.Width - InfoBalloon.Width - 2 Then
            InfoBalloon.X = Line_X.X - InfoBalloon.Width - 2
        Else
            InfoBalloon.X = Line_X.X + 2
        End If

        InfoBalloon.Y = 20

        If Current_Second > All_Data_Range Then Exit Sub
        Dim r As Record
        ' From the print handler this runs only while Has_Show_Line is true. Draw_Line sets that
        ' only after finding a record for Current_Second, and every redraw clears it.
        r = Data_Decoder.records.Item(Current_Second)

        BMPB_1_G.DrawRectangle(Pens.Black, InfoBalloon)

        Dim ItemFont As Font = New Font("Times New Roman", 8, FontStyle.Regular)

        ' As in the summary labels, this offset evaluates to 0.
        Dim StartTimeDifferenceSeconds As Integer = (Convert.ToDateTime("1972-09-05 00:00:00").Hour * 3600) + (Convert.ToDateTime("1972-09-05 00:00:00").Minute * 60) + (Convert.ToDateTime("1972-09-05 00:00:00").Second)

        Dim TimeText As String
        If System.TimeSpan.FromSeconds(Current_Second + StartTimeDifferenceSeconds).ToString.StartsWith("1.") Then
            TimeText = Mid(System.TimeSpan.FromSeconds(Current_Second + StartTimeDifferenceSeconds).ToString, 3)
            BMPB_1_G.DrawString("時間 : " & TimeText, ItemFont, Brushes.Black, InfoBalloon.X + 5, InfoBalloon.Y + 5)
        Else
            TimeText = System.TimeSpan.FromSeconds(Current_Second + StartTimeDifferenceSeconds).ToString
            BMPB_1_G.DrawString("時間 : " & TimeText, ItemFont, Brushes.Black, InfoBalloon.X + 5, InfoBalloon.Y + 5)
        End If
        BMPB_1_G.DrawString("車速 : " & Val(r.Speed) & " Km/hr", ItemFont, Brushes.Black, InfoBalloon.X + 5, InfoBalloon.Y + 20)
        BMPB_1_G.DrawString("轉速 : " & Val(r.RPM) & " RPM", ItemFont, Brushes.Black, InfoBalloon.X + 5, InfoBalloon.Y + 35)

        ' Val turns the flag text into a number, so 1 shows ON in blue as it does on screen.
        If Val(r.D0) = 1 Then
            BMPB_1_G.DrawString("啟動 : ON", ItemFont, Brushes.Blue, InfoBalloon.X + 5, InfoBalloon.Y + 65)
        Else
            BMPB_1_G.DrawString("啟動 : OFF", ItemFont, Brushes.Black, InfoBalloon.X + 5, InfoBalloon.Y + 65)
        End If

        If Val(r.D1) = 1 Then
            BMPB_1_G.DrawString("前門 : ON", ItemFont, Brushes.Blue, InfoBalloon.X + 5, InfoBalloon.Y + 80)
        Else
            BMPB_1_G.DrawString("前門 : OFF", ItemFont, Brushes.Black, InfoBalloon.X + 5, InfoBalloon.Y + 80)
        End If

        If Val(r.D2) = 1 Then
            BMPB_1_G.DrawString("後門 : ON", ItemFont, Brushes.Blue, InfoBalloon.X + 5, InfoBalloon.Y + 95)
        Else
            BMPB_1_G.DrawString("後門 : OFF", ItemFont, Brushes.Black, InfoBalloon.X + 5, InfoBalloon.Y + 95)
        End If


        If Val(r.D3) = 1 Then
            BMPB_1_G.DrawString("左燈 : ON", ItemFont, Brushes.Blue, InfoBalloon.X + 5, InfoBalloon.Y + 110)
        Else
            BMPB_1_G.DrawString("左燈 : OFF", ItemFont, Brushes.Black, InfoBalloon.X + 5, InfoBalloon.Y + 110)
        End If


        If Val(r.D4) = 1 Then
            BMPB_1_G.DrawString("右燈 : ON", ItemFont, Brushes.Blue, InfoBalloon.X + 85, InfoBalloon.Y + 65)
        Else
            BMPB_1_G.DrawString("右燈 : OFF", ItemFont, Brushes.Black, InfoBalloon.X + 85, InfoBalloon.Y + 65)
        End If


        If Val(r.D5) = 1 Then
            BMPB_1_G.DrawString("近燈 : ON", ItemFont, Brushes.Blue, InfoBalloon.X + 85, InfoBalloon.Y + 80)
        Else
            BMPB_1_G.DrawString("近燈 : OFF", ItemFont, Brushes.Black, InfoBalloon.X + 85, InfoBalloon.Y + 80)
        End If


        If Val(r.D6) = 1 Then
            BMPB_1_G.DrawString("遠燈 : ON", ItemFont, Brushes.Blue, InfoBalloon.X + 85, InfoBalloon.Y + 95)
        Else
            BMPB_1_G.DrawString("遠燈 : OFF", ItemFont, Brushes.Black, InfoBalloon.X + 85, InfoBalloon.Y + 95)
        End If


        If Val(r.D7) = 1 Then
            BMPB_1_G.DrawString("煞車 : ON", ItemFont, Brushes.Blue, InfoBalloon.X + 85, InfoBalloon.Y + 110)
        Else
            BMPB_1_G.DrawString("煞車 : OFF", ItemFont, Brushes.Black, InfoBalloon.X + 85, InfoBalloon.Y + 110)
        End If
        ItemFont.Dispose()
        BMPB_1_G.Dispose()
    End Sub

End Class
