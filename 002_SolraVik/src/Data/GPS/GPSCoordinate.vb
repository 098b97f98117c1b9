Namespace Data.GPS

    ''' <summary>
    ''' One NMEA sentence received from the GPS during a measurement (RawString, without the "$"),
    ''' with the position read from it when it is a GPGGA fix.
    ''' </summary>
    <Serializable()>
    Public Class GPSCoordinate
        Public ReadOnly RawString As String
        ''' <summary>PC time at which the sentence was received.</summary>
        Public ReadOnly TimeStamp As DateTime
        Public ReadOnly isGPGGA As Boolean
        ''' <summary>Decimal degrees, north and east positive.</summary>
        Public ReadOnly Latitude, Longitude As Double
        Public ReadOnly Latitude_string, Longitude_string As String
        ''' <summary>UTC time of the fix as sent (hhmmss.ss).</summary>
        Public ReadOnly GPSTime As String

        Public Sub New(rawString As String, timeStamp As DateTime)
            Me.RawString = rawString
            Me.TimeStamp = timeStamp
            ' GPGGA,hhmmss.ss,ddmm.mmmm,N,dddmm.mmmm,E,quality,...
            Dim f = rawString.Split(","c)
            If f(0) = "GPGGA" AndAlso f.Length > 5 AndAlso f(2) <> "" AndAlso f(4) <> "" Then
                isGPGGA = True
                GPSTime = f(1)
                Latitude = NmeaToDegrees(f(2), f(3) = "S")
                Longitude = NmeaToDegrees(f(4), f(5) = "W")
                Latitude_string = f(2) & " " & f(3)
                Longitude_string = f(4) & " " & f(5)
            End If
        End Sub

        Private Shared Function NmeaToDegrees(v As String, negative As Boolean) As Double
            Dim x = Double.Parse(v, Globalization.CultureInfo.InvariantCulture)
            Dim deg = Math.Floor(x / 100)
            Dim res = deg + (x - deg * 100) / 60
            Return If(negative, -res, res)
        End Function

        ''' <summary>X = latitude, Y = longitude.</summary>
        Public ReadOnly Property latlonPoint As PointF
            Get
                Return New PointF(CSng(Latitude), CSng(Longitude))
            End Get
        End Property

        ''' <summary>Great-circle distance in km between two positions in decimal degrees.</summary>
        Public Shared Function CalDistance(lat1 As Double, lon1 As Double, lat2 As Double, lon2 As Double) As Double
            Const R As Double = 6371.0
            Dim dLat = (lat2 - lat1) * Math.PI / 180, dLon = (lon2 - lon1) * Math.PI / 180
            Dim a = Math.Sin(dLat / 2) ^ 2 + Math.Cos(lat1 * Math.PI / 180) * Math.Cos(lat2 * Math.PI / 180) * Math.Sin(dLon / 2) ^ 2
            Return 2 * R * Math.Asin(Math.Min(1, Math.Sqrt(a)))
        End Function
    End Class
End Namespace
