' Builds a one-day speed and RPM chart from a decoder's records and saves it as a PNG file.
' OpenFile stores the decoder and target path, then calls Inital_Trips_Curve and Draw_Curve in
' that order. Inital_Trips_Curve traces raw and averaged speed and RPM lines into four CurveImage
' frames, whose x axis is the record index across 86400 units. Draw_Curve exits unless those
' frames exist. It stretches the two averaged frames onto an 800×650 bitmap, adds axes, scale
' labels, two-hour gridlines and a header, and writes the result to the target path.
Imports System.Drawing
Imports System.Drawing.Bitmap
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Math
Public Class SaveCurve
    ''' <summary>
    ''' Supplies records, vehicleNumber and DataDate; set by OpenFile before any drawing.
    ''' </summary>
    Private decoder As Decoder
    Private IO_mf, Speed_mf, RPM_mf, AVGSpeed_mf, AVGRPM_mf As CurveImage
    ''' <summary>
    ''' Top of the speed scale; values are plotted as y = Speed_Limit - value, so speed 60 lands at
    ''' y 90 and zero sits on the bottom edge.
    ''' </summary>
    Private Speed_Limit As Integer = 150
    ''' <summary>
    ''' Top of the RPM scale, flipped the same way: RPM 3000 lands at y 12000.
    ''' </summary>
    Private RPM_Limit As Integer = 15000
    ''' <summary>
    ''' Seconds in a day; sets the frame width, the source width in Draw_Curve and the time-axis
    ''' scale in Time_To_Pix.
    ''' </summary>
    Private All_Data_Range As Integer = 86400
    ''' <summary>
    ''' Output bitmap, disposed and rebuilt on each Draw_Curve call.
    ''' </summary>
    Private BMPB As Bitmap
    Private Has_Show_Line As Boolean
    Private Current_Second As Integer = 0
    Private Current_Time As String = ""
    ''' <summary>
    ''' Plot area; the bitmap is 50 pixels taller to leave room for the header line.
    ''' </summary>
    Private Curve_Box As Rectangle
    Dim dest As String


    ''' <summary>
    ''' Entry point: Draw_Curve depends on the frames built by Inital_Trips_Curve, so the call order
    ''' here matters.
    ''' </summary>
    Public Sub OpenFile(ByRef decoder As Decoder, dest As String)
        Curve_Box = New Rectangle(0, 0, 800, 600)
        Me.decoder = decoder
        Me.dest = dest

        Call Inital_Trips_Curve()
        Call Draw_Curve()
    End Sub
    Sub Inital_Trips_Curve()
        Speed_mf = Nothing
        RPM_mf = Nothing
        AVGSpeed_mf = Nothing
        AVGRPM_mf = Nothing

        ' A throwaway control's Graphics provides the device-context handle the CurveImage
        ' constructors take; it is released and disposed once all four are built.
        Dim d As New Control()
        Dim g As Graphics = d.CreateGraphics()
        Dim hdc As IntPtr = g.GetHdc()
        Dim beginTime As New DateTime()
        Dim endTime As New DateTime()


        beginTime = CDate("00:00:00")
        endTime = CDate("23:59:59")

        Dim st As New IO.MemoryStream

        ' Height is limit + 1 so every y from 0 through the limit lies inside the frame.
        Speed_mf = New CurveImage(st, hdc, New Rectangle(0, 0, All_Data_Range, Speed_Limit + 1), MetafileFrameUnit.Pixel)
        RPM_mf = New CurveImage(st, hdc, New Rectangle(0, 0, All_Data_Range, RPM_Limit + 1), MetafileFrameUnit.Pixel)
        AVGSpeed_mf = New CurveImage(st, hdc, New Rectangle(0, 0, All_Data_Range, Speed_Limit + 1), MetafileFrameUnit.Pixel)
        AVGRPM_mf = New CurveImage(st, hdc, New Rectangle(0, 0, All_Data_Range, RPM_Limit + 1), MetafileFrameUnit.Pixel)
        g.ReleaseHdc(hdc)
        g.Dispose()
        d.Dispose()

        Dim x_g As CurveImage = Speed_mf
        Dim x_g_RPM As CurveImage = RPM_mf
        Dim x_g_avg As CurveImage = AVGSpeed_mf
        Dim x_g_RPM_avg As CurveImage = AVGRPM_mf

        Dim iCount As Integer = 0
        Dim p As New Point, p_r As New Point, p_avg As New Point, p_r_avg As New Point
        Dim p2 As New Point, p2_r As New Point, p2_avg As New Point, p2_r_avg As New Point

        ' Previous points start on the baseline at x 0, so the first segment rises from zero.
        p.X = 0 : p.Y = Speed_Limit
        p_r.X = 0 : p_r.Y = RPM_Limit
        p_avg.X = 0 : p_avg.Y = Speed_Limit
        p_r_avg.X = 0 : p_r_avg.Y = RPM_Limit


        p2.X = 0 : p2.Y = 0
        p2_r.X = 0 : p2_r.Y = 0
        p2_avg.X = 0 : p2_avg.Y = 0
        p2_r_avg.X = 0 : p2_r_avg.Y = 0
        Dim avg_count As Integer = 0
        Dim myData_Speed As Double
        '取樣資料///////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        '畫車速曲線
        Dim FirstData As Long = 0
        Dim LastData As Long = 0
        Dim LongData As Long = 0
        Dim LongDatas As Long = 0
        Dim SpeedData As New SpeedQueue
        Dim RPMData As New RPMQueue
        ' Starts at -1 so the first record gets index 0; null records are skipped only after the
        ' increment, keeping x aligned with record position.
        Dim count As Integer = -1

        For Each item In decoder.records
            count += 1
            If item Is Nothing Then Continue For
            If FirstData < 0 Then
                If item.RPM > 0 Or item.D0 = "1" Then
                    FirstData = count
                End If
            End If

            ' A record counts as active when RPM is above zero or D0 is "1"; otherwise both queues
            ' are cleared so averages restart after idle time, though the idle value is still
            ' enqueued next.
            If item.RPM > 0 Or item.D0 = "1" Then
                LastData = count
                LongDatas += 1
            Else
                SpeedData.clear()
                RPMData.clear()
            End If
            SpeedData.enqueue(item.Speed)
            RPMData.enqueue(item.RPM)

            ' Only every 8th index draws a segment: record 16 with speed 60 and RPM 3000 yields
            ' speed point (16, 90) and RPM point (16, 12000).
            If count Mod 8 = 0 Then '降低取樣量
                p2.X = count : p2_avg.X = count : p2_r.X = count : p2_r_avg.X = count
                p2.Y = Speed_Limit - (item.Speed)
                p2_r.Y = RPM_Limit - (item.RPM)
                ' Averaged curves use the queue averages in place of the single reading, flipped
                ' by the same limits.
                p2_avg.Y = Speed_Limit - SpeedData.avg
                p2_r_avg.Y = RPM_Limit - RPMData.avg

                ' Each segment joins the last sampled point to the current one, and the current
                ' point then becomes the previous one.
                x_g.DrawLine(Pens.Blue, p.X, p.Y, p2.X, p2.Y)
                x_g_RPM.DrawLine(Pens.Black, p_r.X, p_r.Y, p2_r.X, p2_r.Y)
                x_g_avg.DrawLine(Pens.Blue, p_avg.X, p_avg.Y, p2_avg.X, p2_avg.Y)
                x_g_RPM_avg.DrawLine(Pens.Black, p_r_avg.X, p_r_avg.Y, p2_r_avg.X, p2_r_avg.Y)
                p.X = p2.X : p.Y = p2.Y
                p_r.X = p2_r.X : p_r.Y = p2_r.Y
                p_avg.X = p2_avg.X : p_avg.Y = p2_avg.Y
                p_r_avg.X = p2_r_avg.X : p_r_avg.Y = p2_r_avg.Y
            End If

            myData_Speed += item.Speed
        Next
        Dim LastDataLength As Integer = CDate("1972-09-05 00:00:00").Hour * 3600 + CDate("1972-09-05 00:00:00").Minute * 60 + CDate("1972-09-05 00:00:00").Second
        '畫表頭終止線
        x_g.DrawLine(Pens.Blue, p.X, Speed_Limit, All_Data_Range, Speed_Limit)
        x_g_RPM.DrawLine(Pens.Black, p_r.X, RPM_Limit, All_Data_Range, RPM_Limit)

        '畫平均速終止線
        x_g_avg.DrawLine(Pens.Blue, p_avg.X, Speed_Limit, All_Data_Range, Speed_Limit)
        x_g_RPM_avg.DrawLine(Pens.Black, p_r_avg.X, RPM_Limit, All_Data_Range, RPM_Limit)

        ' Val skips the reference line when the setting is zero, negative or not numeric; a value
        ' of 100 draws a red line at y 50 on the averaged speed frame only.
        If Val(My.Settings.Speed_Reference_1) > 0 Then
            x_g_avg.DrawLine(Pens.Red, 0, (Speed_Limit - Integer.Parse(My.Settings.Speed_Reference_1)), All_Data_Range, (Speed_Limit - Integer.Parse(My.Settings.Speed_Reference_1)))
        End If
        If Val(My.Settings.Speed_Reference_2) > 0 Then
            x_g_avg.DrawLine(Pens.Red, 0, (Speed_Limit - Integer.Parse(My.Settings.Speed_Reference_2)), All_Data_Range, (Speed_Limit - Integer.Parse(My.Settings.Speed_Reference_2)))
        End If

        x_g.Dispose()
        x_g_RPM.Dispose()
        x_g_avg.Dispose()
        x_g_RPM_avg.Dispose()
    End Sub
    ''' <summary>
    ''' 繪製車適當前曲線
    ''' </summary>
    Sub Draw_Curve()

        Has_Show_Line = False
        ' Nothing is drawn or saved until Inital_Trips_Curve has run.
        If Speed_mf Is Nothing Then Exit Sub
        If BMPB IsNot Nothing Then BMPB.Dispose()
        BMPB = New Bitmap(Curve_Box.Width, Curve_Box.Height + 50)
        Dim x_g As Graphics = Graphics.FromImage(BMPB)


        '畫背景
        x_g.FillRectangle(Brushes.White, 0, 0, BMPB.Width, BMPB.Height)

        '畫車速平均曲線
        x_g.DrawImage(AVGSpeed_mf, New Rectangle(30, 20, Curve_Box.Right - 60, Curve_Box.Bottom - 41), New Rectangle(0, 0, Get_Span_Tick(), Speed_Limit + 1), GraphicsUnit.Pixel)


        '畫轉速平均曲線
        x_g.DrawImage(AVGRPM_mf, New Rectangle(30, 20, Curve_Box.Right - 60, Curve_Box.Bottom - 41), New Rectangle(0, 0, Get_Span_Tick(), RPM_Limit + 1), GraphicsUnit.Pixel)


        '畫座標軸
        Dim p As New Pen(Color.Gray)
        p.Width = 1
        Dim p_dash As New Pen(Color.Gray)
        p_dash.Width = 1
        p_dash.DashStyle = Drawing2D.DashStyle.Dash
        p_dash.DashPattern = {3, 3, 3, 3} '設定虛線區間與切換線樣式化
        x_g.DrawLine(p, 30, 20, Curve_Box.Right - 30, 20) '上水平
        x_g.DrawLine(p, 30, Curve_Box.Bottom - 21, Curve_Box.Right - 30, Curve_Box.Bottom - 21) '下水平
        x_g.DrawLine(p, 30, 20, 30, Curve_Box.Bottom - 21) '中垂直線
        x_g.DrawLine(p, Curve_Box.Right - 30, 20, Curve_Box.Right - 30, Curve_Box.Bottom - 21) '兩邊上垂直線
        '上蓋住遮蔽線
        Dim pt As PointF() = New PointF(3) {}
        pt(0).X = 0
        pt(0).Y = 0
        pt(1).X = 29
        pt(1).Y = 0
        pt(2).X = 29
        pt(2).Y = Curve_Box.Height
        pt(3).X = 0
        pt(3).Y = Curve_Box.Height
        x_g.FillPolygon(Brushes.White, pt)
        pt(0).X = Curve_Box.Right - 29
        pt(0).Y = 0
        pt(1).X = Curve_Box.Right
        pt(1).Y = 0
        pt(2).X = Curve_Box.Right
        pt(2).Y = Curve_Box.Height
        pt(3).X = Curve_Box.Right - 29
        pt(3).Y = Curve_Box.Height
        x_g.FillPolygon(Brushes.White, pt)


        Dim i As Integer

        ' The plot height of 559 pixels is split into 30 divisions of about 18.63 pixels; "\ 1"
        ' turns each tick position into a whole number.
        Dim iHeightUnitSpead As Double = (Curve_Box.Bottom - 41) / 30
        Dim iHeightUnitRPM As Double = (Curve_Box.Bottom - 41) / 30

        Dim FontA As New Font("Times New Roman", 14, FontStyle.Regular)
        Dim StringFormatA As New StringFormat()
        StringFormatA.FormatFlags = StringFormatFlags.DirectionVertical
        StringFormatA.Alignment = StringAlignment.Center

        '畫左邊 km 單位
        For i = 1 To 29
            x_g.DrawLine(p, 30, 20 + i * iHeightUnitSpead \ 1, 27, 20 + i * iHeightUnitSpead \ 1)
            ' Every second tick is labeled in steps of 10: i = 2 gives 140 and i = 28 gives 10.
            If i Mod 2 = 0 Then x_g.DrawString(CStr(Speed_Limit - 10 * (i \ 2)), FontA, Brushes.Black, 10, 20 + i * iHeightUnitSpead \ 1, StringFormatA)
        Next

        '畫右邊 RPM 單位
        For i = 1 To 29
            x_g.DrawLine(p, Curve_Box.Right - 30, 20 + i * iHeightUnitRPM \ 1, Curve_Box.Right - 27, 20 + i * iHeightUnitRPM \ 1)
            If i Mod 4 = 0 Then
                ' Every fourth tick gets an RPM label and a dashed gridline: i = 4 gives 15000 -
                ' 2000 = 13000, and i = 28 gives 1000.
                x_g.DrawString(CStr(RPM_Limit - (1000 * i \ 2)), FontA, Brushes.Black, Curve_Box.Right - 30, 20 + i * iHeightUnitRPM \ 1, StringFormatA)
                x_g.DrawLine(p_dash, 30, 20 + i * iHeightUnitRPM \ 1, Curve_Box.Right - 30, 20 + i * iHeightUnitRPM \ 1)
            End If
        Next

        '畫底部時間
        Dim SpanX As Integer = 2400 * 3
        StringFormatA.FormatFlags = 0
        StringFormatA.Alignment = StringAlignment.Center
        p_dash.Color = Color.Red
        Dim PositionX As Integer
        Dim offsetTIme As Integer = 0
        Dim iLoopCounter As Integer = CInt(All_Data_Range / SpanX)
        For i = 0 To iLoopCounter
            PositionX = Time_To_Pix(i * SpanX)
            If PositionX > 29 AndAlso PositionX < Curve_Box.Right - 29 Then
                ' The tick at 86400 seconds formats as "1.00:00:00" and is labeled 0; other ticks
                ' use hh:mm, for example 02:00.
                If TimeSpan.FromSeconds(i * SpanX).ToString = "1.00:00:00" Then
                    x_g.DrawString(CStr(0), FontA, Brushes.Black, PositionX, Curve_Box.Bottom - 20, StringFormatA)
                Else
                    ' With offsetTIme at 0, only the final tick reaches a full day, and that tick
                    ' is already handled above.
                    If TimeSpan.FromSeconds(i * SpanX + offsetTIme).ToString.StartsWith("1.") Then
                        x_g.DrawString(Mid(TimeSpan.FromSeconds(i * SpanX + offsetTIme).ToString, 3), FontA, Brushes.Black, PositionX, Curve_Box.Bottom - 20, StringFormatA)
                    Else
                        x_g.DrawString(TimeSpan.FromSeconds(i * SpanX + offsetTIme).ToString("hh\:mm"), FontA, Brushes.Black, PositionX, Curve_Box.Bottom - 20, StringFormatA)
                    End If
                End If
                x_g.DrawLine(p_dash, PositionX, 20, PositionX, Curve_Box.Bottom - 21)
            End If
        Next

        '畫上 車號 與日期 時間
        x_g.DrawString("車號 : " & decoder.vehicleNumber & "　　日期 : " & Format(decoder.DataDate, "yyyy年MM月dd日"), FontA, Brushes.Black, 385, Curve_Box.Height + 10, StringFormatA)

        ' Saved through a FileStream, as libgdiplus takes a file name as it stands and a path
        ' written with backslashes only resolves under Mono through the framework (MONO_IOMAP).
        ' Save(String) wrote this in-memory bitmap as PNG.
        Using file As New IO.FileStream(dest, IO.FileMode.Create)
            ' FileMode.Create replaces any existing file at dest, and Using closes the stream
            ' after the PNG is written.
            BMPB.Save(file, ImageFormat.Png)
        End Using

        x_g.Dispose()
    End Sub
    ''' <summary>
    ''' Maps seconds to bitmap x: 740/86400 pixels per second plus the 30-pixel margin, so 7200
    ''' gives 91.67, which CInt rounds to 92.
    ''' </summary>
    Public Function Time_To_Pix(ByVal Current_Second As Integer) As Integer
        Dim Unit_Pixel As Double = (Curve_Box.Right - 60) / All_Data_Range
        Return CInt((Current_Second - 0) * Unit_Pixel + 30)
    End Function
    ''' <summary>
    ''' Always returns the full range, so Draw_Curve always shows the whole day.
    ''' </summary>
    Public Function Get_Span_Tick() As Integer
        Return All_Data_Range
    End Function
End Class
