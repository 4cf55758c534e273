' Decodes a binary recorder file into a list of Record entries, one slot for each second of one
' day. The constructor checks that the file exists and stores its path. decode then reads every
' byte and walks them, treating bytes F0 and above as block tags that each take a fixed or
' computed number of bytes. One working Record carries state from block to block: FA and FB blocks
' set its time and identity, F7 sets coordinates, and each FC block copies it into records at the
' slot for its second of day. CheckNext confirms that a block is followed by another tag before F7
' or FC data is used.
Imports System.IO
Public Class Decoder
    ''' <summary>
    ''' Filled only through addTrip and addEvent, and exposed by the trips and events properties.
    ''' </summary>
    Dim _trips As New List(Of Trip)
    Dim _events As New List(Of [Event])
    Dim _path As String
    ''' <summary>
    ''' Set from the most recent FA block, and copied into the working record only while that record
    ''' has no vehicle number.
    ''' </summary>
    Public vehicleNumber As String
    ''' <summary>
    ''' After decode, index n holds the record for second n after midnight, or Nothing where no
    ''' sample fell.
    ''' </summary>
    Public records As New List(Of Record)
    ''' <summary>
    ''' Timestamp of the last FA block decoded.
    ''' </summary>
    Public DataDate As DateTime

    ''' <summary>
    ''' Fails at once when the file is missing, so decode can read _path without checking again.
    ''' </summary>
    Public Sub New(ByVal path As String)
        If File.Exists(path) = False Then
            Throw New Exception("檔案不存在")
        Else
            _path = path
        End If


    End Sub
    ''' <summary>
    ''' In each Case, i += n is one less than the block's length because the For loop adds one more,
    ''' so n+1 is the distance to the next tag. The last byte is never examined as a tag.
    ''' </summary>
    Public Sub decode()
        Dim packArray() As Byte
        Dim DataDateTemp As DateTime = "1980-09-19"   '初始日期
        ' Working record shared by all blocks; its time moves forward one second for each record
        ' emitted, so consecutive FC samples fill consecutive seconds.
        Dim activeRecord As New Record
        Dim errSring As String
        packArray = My.Computer.FileSystem.ReadAllBytes(_path)
        Dim lastposi As Long = 0
        For i As Integer = 0 To packArray.Length - 2
            ' Hex of a byte has no leading zero, so only bytes 0xF0 and above can match a tag; any
            ' other byte moves the scan on by one.
            Select Case Hex(packArray(i))
                Case "F0"
                    Try
                    Catch ex As Exception
                        Throw New Exception("檔案解析錯誤")
                    End Try
                    i += 8
                Case "F3"
                    i += 19
                Case "F5"
                    i += 6
                Case "F6"
                    '計算出有幾組Sat_cont下面的cSat_col，計算出下一組資料是多少Byte
                    Dim TempByteString = HEX_to_BIN(Hex(packArray(i + 1)))
                    ' Each set bit in the mask byte adds a two-byte entry. For mask 0xA1,
                    ' HEX_to_BIN gives 10100001, three bits are set and i += 7, so the next tag is
                    ' 8 bytes on.
                    Dim SatLen As Integer = 0
                    For j = 0 To 7
                        If Mid(TempByteString, j + 1, 1) = "1" Then
                            Dim TempSat As Integer = 0
                            TempSat = CInt(Hex(packArray(i + (SatLen + 1) * 2)) & Format(Val(Hex(packArray(i + 1 + (SatLen + 1) * 2))), "00"))
                            TempSat *= 10
                            SatLen += 1
                        End If
                    Next
                    i += SatLen * 2 + 1
                Case "F7"
                    '取得座標
                    If i + 19 > packArray.Length Then Exit Select
                    ' The block spans 18 bytes, so byte i+18 must be another tag; otherwise this
                    ' F7 is taken as ordinary data and the scan moves on by one byte.
                    If CheckNext(packArray(i + 18)) = False Then Exit Select

                    Try
                        Dim Longitude As UInt32 = 0
                        Dim Latitude As UInt32 = 0
                        ' Bytes are read as BCD digits through Val(Hex(...)), and values are built
                        ' in millionths of a degree: degrees from i+2 and i+3, minutes from i+4,
                        ' hundredths from i+5 and ten-thousandths from i+6. Bytes 01 21 30 50 00
                        ' give 121000000 + 30.5/60*10^6, which rounds to 121508333.
                        Longitude = Val(Hex(packArray(i + 2))) * 10 ^ 8
                        Longitude = Longitude + Val(Hex(packArray(i + 3))) * 10 ^ 6
                        Longitude = Longitude + (Val(Hex(packArray(i + 4))) + Val(Hex(packArray(i + 5))) * 10 ^ -2 + Val(Hex(packArray(i + 6))) * 10 ^ -4) / 60 * 10 ^ 6
                        ' Latitude uses one degree byte, i+7, and the same three-byte minute
                        ' layout in i+8 to i+10.
                        Latitude = Val(Hex(packArray(i + 7))) * 10 ^ 6
                        Latitude = Latitude + (Val(Hex(packArray(i + 8))) + Val(Hex(packArray(i + 9))) * 10 ^ -2 + Val(Hex(packArray(i + 10))) * 10 ^ -4) / 60 * 10 ^ 6
                        ' A zero on either axis keeps the previous coordinates rather than storing
                        ' half a fix.
                        If Longitude <> 0 AndAlso Latitude <> 0 Then
                            activeRecord.Longitude = Longitude * 10 ^ -6
                            activeRecord.Latitude = Latitude * 10 ^ -6
                        End If
                    Catch ex As Exception
                        ' A conversion failure clears the coordinates instead of stopping the
                        ' decode.
                        activeRecord.Longitude = 0
                        activeRecord.Latitude = 0
                    End Try

                    i += 17

                Case "F8"
                    i += 17
                Case "F9"

                    i += 17
                Case "FA"
                    Try
                        ' Bytes i+11 to i+24 are ASCII digits for year, month, day, hour, minute
                        ' and second, joined into text and converted; malformed text throws and
                        ' ends decode with the byte position.
                        DataDateTemp = String.Concat(Chr(packArray(i + 11)), Chr(packArray(i + 12)), Chr(packArray(i + 13)), Chr(packArray(i + 14)), "/", Chr(packArray(i + 15)), Chr(packArray(i + 16)),
                                              "/", Chr(packArray(i + 17)), Chr(packArray(i + 18)), " ",
                                              Chr(packArray(i + 19)), Chr(packArray(i + 20)), ":", Chr(packArray(i + 21)), Chr(packArray(i + 22)), ":",
                                              Chr(packArray(i + 23)), Chr(packArray(i + 24)))
                        ' Ten ASCII bytes right after the tag, trimmed of padding spaces.
                        vehicleNumber = Trim(String.Concat(Chr(packArray(i + 1)), Chr(packArray(i + 2)), Chr(packArray(i + 3)), Chr(packArray(i + 4)),
                                                    Chr(packArray(i + 5)), Chr(packArray(i + 6)), Chr(packArray(i + 7)), Chr(packArray(i + 8)), Chr(packArray(i + 9)), Chr(packArray(i + 10))))
                        activeRecord.DateTime = DataDateTemp
                        DataDate = DataDateTemp
                        ' Only the first FA block names the working record's vehicle, while later
                        ' blocks still update vehicleNumber.
                        If activeRecord.VehicleNumber = "" Then
                            activeRecord.VehicleNumber = vehicleNumber
                        End If
                    Catch ex As Exception
                        errSring = "Exception at " & i
                        Throw New Exception("檔案解析錯誤:" & errSring)
                    End Try

                    i += 39

                Case "FB"
                    Try
                        ' Seven BCD bytes, each padded to two hex digits, give the year (two
                        ' bytes), month, day, hour, minute and second; a byte 0x05 becomes "05".
                        Dim TripStart As DateTime = IIf(Hex(packArray(i + 1)).Length = 1, "0" & Hex(packArray(i + 1)), Hex(packArray(i + 1))) & IIf(Hex(packArray(i + 2)).Length = 1, "0" & Hex(packArray(i + 2)), Hex(packArray(i + 2))) & "/" &
                        IIf(Hex(packArray(i + 3)).Length = 1, "0" & Hex(packArray(i + 3)), Hex(packArray(i + 3))) & "/" &
                        IIf(Hex(packArray(i + 4)).Length = 1, "0" & Hex(packArray(i + 4)), Hex(packArray(i + 4))) & " " &
                        IIf(Hex(packArray(i + 5)).Length = 1, "0" & Hex(packArray(i + 5)), Hex(packArray(i + 5))) & ":" &
                        IIf(Hex(packArray(i + 6)).Length = 1, "0" & Hex(packArray(i + 6)), Hex(packArray(i + 6))) & ":" &
                        IIf(Hex(packArray(i + 7)).Length = 1, "0" & Hex(packArray(i + 7)), Hex(packArray(i + 7)))
                        activeRecord.DateTime = TripStart

                        ' Twelve ASCII bytes from i+9; byte i+8 is not read.
                        activeRecord.DriverNumber = Trim(String.Concat(Chr(packArray(i + 9)), Chr(packArray(i + 10)), Chr(packArray(i + 11)), Chr(packArray(i + 12)),
                                                    Chr(packArray(i + 13)), Chr(packArray(i + 14)), Chr(packArray(i + 15)), Chr(packArray(i + 16)), Chr(packArray(i + 17)), Chr(packArray(i + 18)), Chr(packArray(i + 19)), Chr(packArray(i + 20))))

                    Catch ex As Exception
                        errSring = "Exception at " & i
                        Throw New Exception("檔案解析錯誤:" & errSring)
                    End Try
                    i += 28
                Case "FC"
                    If i + 6 > packArray.Length Then Exit Select
                    ' The block spans 5 bytes, so byte i+5 must be a tag for the block to be
                    ' decoded.
                    If CheckNext(packArray(i + 5)) = False Then Exit Select
                    Try
                        ' RPM is the byte times 50, and speed is in tenths, built from byte i+3
                        ' and the high nibble of i+4. Bytes 28, 03, 25 at i+1, i+3 and i+4 give
                        ' 2000 rpm and 3*16+2 = 50, which is stored as 5.0.
                        Dim rpm As Integer = 50 * packArray(i + 1)
                        Dim Speed As Short = (packArray(i + 3) * 16 + packArray(i + 4) \ 16)
                        Dim StatusF As Short = packArray(i + 2)

                        '前後速度差太大處理
                        If rpm - activeRecord.RPM > 3000 And records.Count > 0 Then
                            ' Once records exist, an RPM rise of more than 3000 or a speed rise of
                            ' more than 300 tenths is replaced by the previous value; drops are
                            ' kept.
                            rpm = activeRecord.RPM
                        End If
                        If Speed - activeRecord.Speed * 10 > 300 And records.Count > 0 Then
                            Speed = activeRecord.Speed * 10
                        End If

                        If activeRecord.Speed > 0 Then
                            activeRecord.Speed = activeRecord.Speed
                        End If
                        activeRecord.Speed = Speed * 0.1
                        activeRecord.RPM = rpm

                        ' A D flag is "1" when OR-ing the status byte with a mask that lacks only
                        ' that bit gives 0xFF; D0 is the lowest bit.
                        If (StatusF Or &HFE) = &HFF Then
                            activeRecord.D0 = "1"c
                        Else
                            activeRecord.D0 = "0"c
                        End If
                        If (StatusF Or &HFD) = &HFF Then
                            activeRecord.D1 = "1"c
                        Else
                            activeRecord.D1 = "0"c
                        End If
                        If (StatusF Or &HFB) = &HFF Then
                            activeRecord.D2 = "1"c
                        Else
                            activeRecord.D2 = "0"c
                        End If
                        If (StatusF Or &HF7) = &HFF Then
                            activeRecord.D3 = "1"c
                        Else
                            activeRecord.D3 = "0"c
                        End If
                        If (StatusF Or &HEF) = &HFF Then
                            activeRecord.D4 = "1"c
                        Else
                            activeRecord.D4 = "0"c
                        End If
                        If (StatusF Or &HDF) = &HFF Then
                            activeRecord.D5 = "1"c
                        Else
                            activeRecord.D5 = "0"c
                        End If
                        If (StatusF Or &HBF) = &HFF Then
                            activeRecord.D6 = "1"c
                        Else
                            activeRecord.D6 = "0"c
                        End If
                        If (StatusF Or &H7F) = &HFF Then
                            activeRecord.D7 = "1"c
                        Else
                            activeRecord.D7 = "0"c
                        End If

                        ' Seconds since midnight of the working time; Nothing entries pad the list
                        ' so this sample lands at that index, but if the list is already longer
                        ' the sample is simply appended.
                        Dim index As Integer = (activeRecord.DateTime.Hour * 60 * 60) + (activeRecord.DateTime.Minute * 60) + (activeRecord.DateTime.Second)
                        Do While records.Count < index
                            records.Add(Nothing)
                        Loop
                        records.Add(activeRecord.Clone)
                        activeRecord.DateTime = DateAdd(DateInterval.Second, 1, activeRecord.DateTime)


                        ' The low nibble of byte i+4 repeats the sample for that many more
                        ' seconds; 0x25 adds five copies, six seconds in all.
                        For index2 As Integer = 1 To packArray(i + 4) Mod 16
                            records.Add(activeRecord.Clone)
                            activeRecord.DateTime = DateAdd(DateInterval.Second, 1, activeRecord.DateTime)
                        Next


                    Catch ex As Exception
                        Throw New Exception("檔案解析錯誤")
                    End Try

                    i += 4
                Case "FD"
                    i += 6
                Case "FE"
                    i += 7
                Case Else
                    lastposi = i
            End Select
            ' Lets the UI handle pending messages during the per-byte scan.
            Application.DoEvents()
        Next
        ' Pads to 86400 entries, one per second of a day, so callers can index any second.
        Do While records.Count < 86400
            records.Add(Nothing)
        Loop
    End Sub


    ''' <summary>
    ''' Turns each hex digit into four bits, most significant first. Characters outside 0-9 and A-F
    ''' add nothing, and empty input gives an empty string. A single digit such as "5" yields only
    ''' "0101".
    ''' </summary>
    Public Function HEX_to_BIN(ByVal Hex As String) As String
        Dim i As Long, Bin As String = ""
        Hex = UCase(Hex)
        For i = 1 To Len(Hex)
            Select Case Mid(Hex, i, 1)
                Case "0" : Bin = Bin & "0000"
                Case "1" : Bin = Bin & "0001"
                Case "2" : Bin = Bin & "0010"
                Case "3" : Bin = Bin & "0011"
                Case "4" : Bin = Bin & "0100"
                Case "5" : Bin = Bin & "0101"
                Case "6" : Bin = Bin & "0110"
                Case "7" : Bin = Bin & "0111"
                Case "8" : Bin = Bin & "1000"
                Case "9" : Bin = Bin & "1001"
                Case "A" : Bin = Bin & "1010"
                Case "B" : Bin = Bin & "1011"
                Case "C" : Bin = Bin & "1100"
                Case "D" : Bin = Bin & "1101"
                Case "E" : Bin = Bin & "1110"
                Case "F" : Bin = Bin & "1111"
            End Select
        Next
        HEX_to_BIN = Bin
    End Function

    ''' <summary>
    ''' True when the byte is F0, F3, or any of F5 to FE, the tags decode handles. It confirms that
    ''' a block ends where another begins.
    ''' </summary>
    Public Function CheckNext(ByVal head As Byte) As Boolean
        If Not (Hex(head) <> "F0" AndAlso Hex(head) <> "F3" AndAlso Hex(head) <> "F5" AndAlso Hex(head) <> "F7" AndAlso
             Hex(head) <> "F7" AndAlso Hex(head) <> "F8" AndAlso Hex(head) <> "F9" AndAlso Hex(head) <> "FA" AndAlso
             Hex(head) <> "FB" AndAlso Hex(head) <> "FC" AndAlso Hex(head) <> "FD" AndAlso Hex(head) <> "FE") OrElse
             Hex(head) = "F6" Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub addTrip(ByVal trip As Trip)
        _trips.Add(trip)

    End Sub

    Private Sub addEvent(ByVal _event As [Event])
        _events.Add(_event)
    End Sub
    ''' <summary>
    ''' Returns the internal list itself, so changes made by callers reach the decoder's list.
    ''' </summary>
    Public ReadOnly Property trips() As List(Of Trip)
        Get
            Return _trips
        End Get
    End Property
    Public ReadOnly Property events() As List(Of [Event])
        Get
            Return _events
        End Get
    End Property
End Class

''' <summary>
''' Holds one event's type, reference and value, with its time and trip id; Serializable lets .NET
''' serialization process it.
''' </summary>
<Serializable()> Public Class [Event]
    Inherits Cloneable
    Public id As String
    Public trip_id As Integer
    Public type As String = ""
    Public reference As Single = 0
    Public value As Single = 0
    Public DateTime As DateTime
End Class
