' Shows a measurement's GPS track as a static map image in an embedded web browser, with a label
' giving start and end location, total distance and start time. Points come either from a
' caller-supplied list or from a datafile via init, which keeps only the fixes inside the
' acquisition window. buildMap turns the current point list and zoom level into a request URL, and
' every zoom change calls it again. The points are shared state: init refills them and buildMap
' and getDistance read them.
Imports System.Text
Imports SolraVik.Data.GPS
Imports System.Globalization
Namespace GUI
Public Class frmGPSmap

    ''' <summary>
    ''' Each point holds latitude in X and longitude in Y, matching the lat,lon order written into
    ''' the URL.
    ''' </summary>
    Private _pointList As New List(Of PointF)
    Private _startString(3) As String
    Private _endString(4) As String
    ''' <summary>
    ''' Zoom level sent to the map service; ZoomIn and ZoomOut keep it between 0 and 21.
    ''' </summary>
    Private _zoomlevel As Integer = 13
    Private _startTime As DateTime

    ''' <summary>
    ''' Create a map with the coordinates of a measurement shown
    ''' </summary>
    ''' <param name="latLonList">List of latitude and longitude coordinates</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal latLonList As List(Of PointF))
        InitializeComponent()
        Icon = Utils.UImage.IconFromBitmap(My.Resources.geolocation)
        ' This constructor only builds the map; the info label is filled only through init.
        Me._pointList = latLonList
        buildMap()
    End Sub

    ''' <summary>
    ''' Builds the whole request URL and navigates to it. Any exception is shown in a message box
    ''' rather than passed to the caller.
    ''' </summary>
    Protected Sub buildMap()
        Try

            '    http://maps.google.com/maps/api/staticmap?center=40.714728,-73.998672&zoom=14&size=512x512&maptype=roadmap&markers=color:blue%7Clabel:S%7C40.702147,-74.015794&markers=color:green%7Clabel:G%7C40.711614,-74.012318&markers=color:red%7Clabel:C%7C40.718217,-73.998284&sensor=false
            'http://maps.google.com/maps/api/staticmap?center=51.6576000,5.2951200&zoom=15&size=400x400&maptype=hybrid&markers=color:blue%7Clabel:S%7C51.6026000,6.8951200&markers=color:green%7Clabel:G%7C51.6924000,7.3951200&markers=color:red%7Clabel:C%7C51.6576000,5.2951200|51.6126000,6.8751200&sensor=false

            Dim urlString As New StringBuilder
            urlString.Append("http://maps.google.com/maps/api/staticmap?")
            urlString.Append(String.Format("zoom={0}", _zoomlevel))
            ' The image size follows the form's size when the map is built, minus 20 pixels each
            ' way.
            urlString.Append(String.Format("&size={0}x{1}", Width - 20, Height - 20))
            urlString.Append("&maptype=hybrid")
            urlString.Append("&path=color:0x0000ff|weight:5")
            'path=|24.38338,68.027|24.39268,68.02766|24.39268,68.02766|24.40272,68.02625

            'loop through the points until max. length of url is reached
            Dim allowedLength As Integer
            'what is the actual length of the url string?
            allowedLength = CInt(Math.Floor((2048 - (urlString.Length + 115)) / 21))
            ' Works out the stride through the point list so the URL stays within the
            ' 2048-character budget. Each point is budgeted at 21 characters, and 115 characters
            ' are held back for the markers and sensor text added after the loop. Example: a
            ' 117-character prefix gives floor((2048 - 232) / 21) = 86 allowed points. With 200
            ' points the stride is ceil(200 / 86) = 3, so indices 0, 3, …, 198 are sent, which is
            ' 67 points.
            Dim numberOfPoints As Integer
            numberOfPoints = CInt(Math.Ceiling(_pointList.Count / allowedLength))
            For i As Integer = 0 To _pointList.Count - 1 Step numberOfPoints
                ' The invariant culture makes sure the decimal separator is a dot whatever the
                ' user's locale.
                urlString.Append(String.Format("|{0},{1}", _pointList.Item(i).X.ToString("F5", CultureInfo.InvariantCulture), _pointList.Item(i).Y.ToString("F5", CultureInfo.InvariantCulture)))
            Next

            ' The green S marker is the first point and the red E marker is the last point in the
            ' full list, even when the stride skips the last point in the path.
            urlString.Append(String.Format("&markers=color:green%7Clabel:S%7C{0},{1}", _pointList.Item(0).X.ToString("F5", CultureInfo.InvariantCulture), _pointList.Item(0).Y.ToString("F5", CultureInfo.InvariantCulture)))
            urlString.Append(String.Format("&markers=color:red%7Clabel:E%7C{0},{1}", _pointList.Item(_pointList.Count - 1).X.ToString("F5", CultureInfo.InvariantCulture), _pointList.Item(_pointList.Count - 1).Y.ToString("F5", CultureInfo.InvariantCulture)))
            urlString.Append("&sensor=false")

            Me.WebBrowser1.Navigate(urlString.ToString())
        Catch ex As Exception
            MsgBox(ex.Message.ToString(), MsgBoxStyle.Exclamation, "Error")
        End Try

    End Sub

    ''' <summary>
    ''' Reads index 0 and 1 (latitude and longitude strings) of the start and end arrays filled in
    ''' init.
    ''' </summary>
    Private Sub placeInfo()
        'place information about start/end date/time and length
        lblInfo.Text = String.Format("Start location: {0} {1} " & vbCrLf & "End location: {2} {3}", _startString(0), _startString(1), _endString(0), _endString(1))
        lblInfo.Text &= String.Format(vbCrLf & "Total distance: {0:0.##} km", getDistance)
        lblInfo.Text &= String.Format(vbCrLf & "GPS time at start: {0}", _startTime.ToString)
    End Sub
    ''' <summary>
    ''' Create a map for the gps track of the whole acquisition
    ''' </summary>
    ''' <param name="datafile">Datafile containing the gps information</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef datafile As SolraVik.Data.DataFileWrapper)
        InitializeComponent()
        Icon = Utils.UImage.IconFromBitmap(My.Resources.geolocation)
        init(datafile)
    End Sub

    Public Sub changeDatafile(ByVal datafile As SolraVik.Data.DataFileWrapper)
        init(datafile)
    End Sub

    ''' <summary>
    ''' Resets the points, zoom, start data and start time before scanning, so it can be called
    ''' again through changeDatafile.
    ''' </summary>
    Protected Sub init(ByVal datafile As SolraVik.Data.DataFileWrapper)

        _pointList.Clear()
        _zoomlevel = 13
        ReDim _startString(3)
        _startTime = Nothing
        'build the string for the web browser

        If datafile.CytoSettings.enableGPS Then
            If Not Equals(datafile.MeasurementInfo.GPSData, Nothing) Then
                For i As Integer = 0 To datafile.MeasurementInfo.GPSData.Count - 1
                    If datafile.MeasurementInfo.GPSData.Item(i).isGPGGA Then
                        ' Only GPGGA fixes strictly after the flush period and strictly before the
                        ' end of acquisition are kept.
                        If datafile.MeasurementInfo.GPSData.Item(i).TimeStamp > datafile.MeasurementInfo.MeasurementStart.AddSeconds(datafile.MeasurementInfo.startFlushTime) Then
                            'first part is flush time
                            If datafile.MeasurementInfo.GPSData.Item(i).TimeStamp < datafile.MeasurementInfo.MeasurementStart.AddSeconds(datafile.MeasurementInfo.endAcquireTime) Then
                                ' _startString(0) is Nothing after the ReDim, so only the first
                                ' kept fix sets the start data. Every kept fix overwrites the end
                                ' data, so the last one remains.
                                If Equals(_startString(0), Nothing) Then
                                    _startString = New String() {datafile.MeasurementInfo.GPSData.Item(i).Latitude_string, datafile.MeasurementInfo.GPSData.Item(i).Longitude_string, CStr(datafile.MeasurementInfo.GPSData.Item(i).TimeStamp), datafile.MeasurementInfo.GPSData.Item(i).GPSTime}
                                    _startTime = datafile.MeasurementInfo.GPSData.Item(i).TimeStamp
                                End If
                                _endString = New String() {datafile.MeasurementInfo.GPSData.Item(i).Latitude_string, datafile.MeasurementInfo.GPSData.Item(i).Longitude_string, CStr(datafile.MeasurementInfo.GPSData.Item(i).TimeStamp), datafile.MeasurementInfo.GPSData.Item(i).GPSTime}
                                _pointList.Add(datafile.MeasurementInfo.GPSData.Item(i).latlonPoint)
                            End If
                        End If
                    End If
                Next
            End If
        End If

        buildMap()
        placeInfo()
    End Sub
    ''' <summary>
    ''' Sums the CalDistance results between consecutive points. The result is 0 for fewer than two
    ''' points, and placeInfo shows it as kilometres.
    ''' </summary>
    Private Function getDistance() As Double
        Dim distance As Double = 0
        For i As Integer = 1 To _pointList.Count - 1
            distance = distance + SolraVik.Data.GPS.GPSCoordinate.CalDistance(_pointList(i - 1).X, _pointList(i - 1).Y, _pointList(i).X, _pointList(i).Y)
        Next
        Return distance
    End Function

    Public Sub ZoomIn()

        _zoomlevel = Math.Min(21, _zoomlevel + 1)
        buildMap()
    End Sub

    Public Sub ZoomOut()

        _zoomlevel = Math.Max(0, _zoomlevel - 1)
        buildMap()
    End Sub

    Private Sub btnZoomOut_Click(sender As Object, e As EventArgs) Handles btnZoomOut.Click
        ZoomOut()
    End Sub

    Private Sub btnZoomIn_Click(sender As Object, e As EventArgs) Handles btnZoomIn.Click
        ZoomIn()
    End Sub
End Class
End Namespace
