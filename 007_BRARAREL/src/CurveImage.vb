Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.CompilerServices

''' <summary>
''' Records the lines of a chart in the chart's own units (one x unit per second of the day), where
''' the charts used a recording Metafile: libgdiplus records into a Metafile but can't play it back
''' (DrawImage of a Metafile throws or paints nothing). Graphics.DrawImage(curve, destRect, srcRect,
''' unit) then draws the srcRect window of it stretched into destRect, as it did for the Metafile.
''' </summary>
Public Class CurveImage
    Implements IDisposable

    Private ReadOnly frame As Rectangle
    Private ReadOnly paths As New Dictionary(Of Color, GraphicsPath)

    ''' <summary>
    ''' Takes a Metafile's arguments; only the frame counts.
    ''' </summary>
    Public Sub New(stream As IO.Stream, referenceHdc As IntPtr, frameRect As Rectangle, frameUnit As MetafileFrameUnit)
        frame = frameRect
    End Sub

    Public ReadOnly Property Width As Integer
        Get
            Return frame.Width
        End Get
    End Property

    Public Sub DrawLine(pen As Pen, x1 As Single, y1 As Single, x2 As Single, y2 As Single)
        Dim path As GraphicsPath = Nothing
        If Not paths.TryGetValue(pen.Color, path) Then
            path = New GraphicsPath()
            paths.Add(pen.Color, path)
        End If
        ' A line that doesn't go on from the last one starts a figure of its own.
        If path.PointCount = 0 OrElse path.GetLastPoint() <> New PointF(x1, y1) Then path.StartFigure()
        path.AddLine(x1, y1, x2, y2)
    End Sub

    Friend Sub Draw(g As Graphics, destRect As Rectangle, srcRect As Rectangle)
        Dim state = g.Save()
        g.SetClip(destRect, CombineMode.Intersect)
        Dim sx As Single = destRect.Width / srcRect.Width, sy As Single = destRect.Height / srcRect.Height
        Using m As New Matrix(sx, 0, 0, sy, destRect.X - srcRect.X * sx, destRect.Y - srcRect.Y * sy)
            For Each pair In paths
                Using path = CType(pair.Value.Clone(), GraphicsPath), pen As New Pen(pair.Key)
                    path.Transform(m)
                    g.DrawPath(pen, path)
                End Using
            Next
        End Using
        g.Restore(state)
    End Sub

    ''' <summary>
    ''' Ends drawing, as disposing a Metafile's Graphics did; the lines stay.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Module CurveImageDrawing
    <Extension()>
    Public Sub DrawImage(g As Graphics, image As CurveImage, destRect As Rectangle, srcRect As Rectangle, srcUnit As GraphicsUnit)
        image.Draw(g, destRect, srcRect)
    End Sub
End Module
