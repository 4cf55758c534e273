''' <summary>
''' Serializable trip record holding identity, times, distance and a speed total, plus events
''' appended in order by addEvent.
''' </summary>
<Serializable()>
Public Class Trip
    Inherits Cloneable

    Public id As Integer
    Public driver_number As String = "", vehicle_number As String = ""
    Public begin_at As Date = Nothing, end_at As Date = Nothing
    Public distance As Single = 0
    Public sumSpeed As Double = 0
    Private _events As List(Of [Event]) = New List(Of [Event])

    Public Sub addEvent(ByVal _event As [Event])
        _events.Add(_event)
    End Sub

    ''' <summary>
    ''' Returns the internal list itself, so any change a caller makes also changes the trip.
    ''' </summary>
    Public Function events()
        Return _events
    End Function

End Class
