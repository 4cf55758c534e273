''' <summary>
''' Keeps a running sum of the most recent values, at most 61, so avg returns their rounded mean as
''' a string without rescanning; clear resets both.
''' </summary>
Public Class RPMQueue
    Dim sum As Single
    Dim queue As New Queue(Of Single)

    Public Sub enqueue(value As Single)
        If queue.Count > 60 Then
            sum -= queue.Dequeue
        End If
        queue.Enqueue(value)
        sum += value
    End Sub

    Public Function avg()
        Return Format(sum / queue.Count, "0")
    End Function

    Public Sub clear()
        queue.Clear()
        sum = 0
    End Sub
End Class
