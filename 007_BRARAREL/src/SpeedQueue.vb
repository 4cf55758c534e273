''' <summary>
''' Keeps a running sum over a bounded queue of speeds, so the average needs no rescan.
''' </summary>
Public Class SpeedQueue
    Private sum As Single, queue As New Queue(Of Single)

    Public Sub New()
    End Sub

    Public Sub enqueue(ByVal value As Single)
        ' The oldest value is dropped only above 60 entries, so the window holds at most 61
        ' values.
        If queue.Count > 60 Then
            sum -= queue.Dequeue
        End If
        queue.Enqueue(value)
        sum += value
    End Sub

    Public Function avg()
        Return Format(sum / queue.Count, "0.#")
    End Function

    Public Sub clear()
        If queue.Count > 0 Then
            queue.Clear()
        End If
        sum = 0
    End Sub
End Class
