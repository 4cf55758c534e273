''' <summary>
''' Holds one decoded sample: time, driver and vehicle identifiers, speed, RPM, position, and eight
''' character flags D0–D7 that default to "0" and that the report marks when set to "1".
''' </summary>
<Serializable()> _
Public Class Record
    Inherits Cloneable
    Public DateTime As Date
    Public DriverNumber As String = ""
    Public VehicleNumber As String = ""

    Public Speed As Single = 0
    Public RPM As Integer = 0       '每分鐘幾圈
    Public Longitude As Single = 0  '經度
    Public Latitude As Single = 0   '緯度

    Public D0 As Char = "0"
    Public D1 As Char = "0"
    Public D2 As Char = "0"
    Public D3 As Char = "0"
    Public D4 As Char = "0"
    Public D5 As Char = "0"
    Public D6 As Char = "0"
    Public D7 As Char = "0"
End Class
