Imports log4net
Imports SolraVik.Data.GPS.GPSCoordinate
Imports System.Drawing.Point
Namespace GUI
''' <summary>
''' class to handle display of GPS coordinates
''' </summary>
Public Class ctrlGPS
    ''' <summary>
    ''' standard logger
    ''' </summary>
    ''' <remarks></remarks>
    Shared _log As ILog = LogManager.GetLogger(Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    ''' <summary>
    ''' list of GPS latitude and longitudes
    ''' </summary>
    Private _pointList As New List(Of PointF)
    ''' <summary>
    ''' array containing the info row at start
    ''' </summary>
    ''' <remarks></remarks>
    Private _startString(0 To 3) As String
    ''' <summary>
    ''' array containing the last good info row at end of file
    ''' </summary>
    ''' <remarks></remarks>
    Private _endString(0 To 4) As String

    ''' <summary>
    ''' default zoomlevel
    ''' </summary>
    ''' <remarks></remarks>
    Private _zoomlevel As Integer = 13

    ''' <summary>
    ''' latest time we received GPS data
    ''' </summary>
    ''' <remarks></remarks>
    Private _startTime As DateTime

    ''' <summary>
    ''' basic initialization. This does only the basic visual definitions of the control. It typically should be followed by an 'init' call
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Initialization routine to add list of latitudes and longitudes to the widget and then
    ''' to display the map with all these points marked
    ''' </summary>
    ''' <param name="latLonList">List of GPS points</param>
    ''' <remarks></remarks>
    Public Sub New(latLonList As List(Of PointF))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _pointList = latLonList
        buildMap()
    End Sub

    ''' <summary>
    ''' Basic initialization of control. Initializes control and then loads datafile information and builds map.
    ''' the subroutine .init performs the actual initialization
    ''' </summary>
    Public Sub New(ByRef datafile As Data.DataFileWrapper)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        init(datafile)
    End Sub

    ''' <summary>
    ''' Another interface to the init subroutine. This changes the location of the GPS points from that
    ''' given at initialization.
    ''' </summary>
    ''' <param name="datafile"></param>
    ''' <remarks></remarks>
    Public Sub changeDatafile(datafile As Data.DataFileWrapper)
        init(datafile)
    End Sub

    ''' <summary>
    ''' Initialize widget from data file. Is also called by the new statement
    ''' </summary>
    ''' <param name="datafile"></param>
    ''' <remarks></remarks>
    Public Sub init(datafile As Data.DataFileWrapper)
        'delete old data
        _pointList.Clear()
        ' Reset so a second datafile does not inherit the zoom, start, end or time of the previous
        ' one.
        _zoomlevel = 13
        _startString = New String(3) {}
        _endString = New String(4) {}
        _startTime = New DateTime()

        'only use GPS points when GPS is switched on
        If (datafile.CytoSettings.enableGPS) Then
            If (Not Equals(datafile.MeasurementInfo.GPSData, Nothing)) Then

                For i = 0 To datafile.MeasurementInfo.GPSData.Count - 1
                    ' Only GPGGA entries with a timestamp strictly between the end of the flush
                    ' and the end of acquisition are used.
                    If ((datafile.MeasurementInfo.GPSData(i).isGPGGA) AndAlso
                        (datafile.MeasurementInfo.GPSData(i).TimeStamp > datafile.MeasurementInfo.MeasurementStart.AddSeconds(datafile.MeasurementInfo.startFlushTime)) AndAlso
                        (datafile.MeasurementInfo.GPSData(i).TimeStamp < datafile.MeasurementInfo.MeasurementStart.AddSeconds(datafile.MeasurementInfo.endAcquireTime))) Then
                        ' _startString(0) stays Nothing until the first accepted entry. The start
                        ' therefore holds the first fix, while the end is overwritten each time to
                        ' hold the last.
                        If (Equals(_startString(0), Nothing)) Then
                            _startString = {datafile.MeasurementInfo.GPSData(i).Latitude_string,
                                           datafile.MeasurementInfo.GPSData(i).Longitude_string,
                                           datafile.MeasurementInfo.GPSData(i).TimeStamp,
                                           datafile.MeasurementInfo.GPSData(i).GPSTime}
                            _startTime = datafile.MeasurementInfo.GPSData(i).TimeStamp
                        End If
                        _endString = {datafile.MeasurementInfo.GPSData(i).Latitude_string,
                                        datafile.MeasurementInfo.GPSData(i).Longitude_string,
                                        datafile.MeasurementInfo.GPSData(i).TimeStamp,
                                        datafile.MeasurementInfo.GPSData(i).GPSTime}
                        _pointList.Add(datafile.MeasurementInfo.GPSData(i).latlonPoint)
                    End If
                Next
            End If

        End If

        ' With no accepted points, buildMap returns without navigating, while placeInfo still
        ' shows empty locations and a distance of 0.
        buildMap()
        placeInfo()

    End Sub

    ''' <summary>
    ''' method to build maps. This is where we output to Google maps
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub buildMap()
        Try

            ' The markers below read _pointList(0), which needs at least one point.
            If (_pointList.Count = 0) Then
                Return
            End If

            'build the static map URL
            Dim url As New Text.StringBuilder
            url.Append("http://maps.google.com/maps/api/staticmap?")
            url.Append(String.Format("zoom={0}", _zoomlevel))
            ' Example: the designer size of 623x496 asks for a 603x476 image.
            url.Append(String.Format("&size={0}x{1}", Me.Width - 20, Me.Height - 20))
            url.Append("&maptype=hybrid")
            url.Append("&path=color:0x0000ff|weight:5")
            'available URL length is 2048. Each point has a length of about 21 (2 digit number for zoomlevel, 
            ' a number like -123.12345 for latitude12+1=13
            'a number like 12.23463 for longitude 10+1=11
            ' separator ',' 1
            Dim maxSamples As Integer = Math.Floor((2048 - (url.Length + 115)) / 21)
            ' With 1000 points the factor is Ceiling(1000 / 87) = 12, so indices 0, 12, ... 996
            ' are drawn and the final point may be skipped. The E marker still uses the final
            ' point.
            Dim sampleFactor As Integer = Math.Ceiling(_pointList.Count / maxSamples)
            For i As Integer = 0 To _pointList.Count - 1 Step sampleFactor
                ' InvariantCulture keeps the decimal point whatever the locale, since a comma
                ' separator would split each coordinate pair.
                url.Append(String.Format("|{0},{1}",
                                         _pointList(i).X.ToString("F5", Globalization.CultureInfo.InvariantCulture),
                                         _pointList(i).Y.ToString("F5", Globalization.CultureInfo.InvariantCulture)))
            Next

            ' %7C is the encoded '|' separator inside the markers parameter.
            url.Append(String.Format("&markers=color:green%7Clabel:S%7C{0},{1}",
                                     _pointList(0).X.ToString("F5", Globalization.CultureInfo.InvariantCulture),
                                     _pointList(0).Y.ToString("F5", Globalization.CultureInfo.InvariantCulture)))
            url.Append(String.Format("&markers=color:red%7Clabel:E%7C{0},{1}",
                                     _pointList(_pointList.Count - 1).X.ToString("F5", Globalization.CultureInfo.InvariantCulture),
                                     _pointList(_pointList.Count - 1).Y.ToString("F5", Globalization.CultureInfo.InvariantCulture)))

            url.Append("&sensor=false")


            WebBrowser1.Navigate(url.ToString)
        Catch ex As Exception
            ' On failure the error is logged and shown, and the browser keeps its previous page.
            _log.Error("Error in building GPS Map", ex)
            MsgBox(ex.Message.ToString, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' place start and endpoint information in header text box
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub placeInfo()
        lblInfo.Text = String.Format("Start location: {0} {1} " & vbNewLine &
                                     "End location: {2} {3}", _startString(0), _startString(1), _endString(0), _endString(1))
        ' Format 0.## shows at most two decimals, e.g. 3.14159 as 3.14 and 3.1 as 3.1.
        lblInfo.Text &= String.Format(vbNewLine & "Total distance: {0:0.##} km", Me.getDistance)
        lblInfo.Text &= String.Format(vbNewLine & "GPS time at start: {0}", _startTime.ToString())
    End Sub

    ''' <summary>
    ''' calculate total distance in the track
    ''' </summary>
    ''' <returns>total distance in a track</returns>
    ''' <remarks></remarks>
    Private Function getDistance() As Double
        getDistance = 0
        ' Sums every consecutive pair of the full list, not the sampled path. Fewer than two
        ' points gives 0.
        For i As Integer = 1 To _pointList.Count - 1
            getDistance += CalDistance(_pointList(i - 1).X, _pointList(i - 1).Y, _pointList(i).X, _pointList(i).Y)
        Next
    End Function

    ''' <summary>
    ''' Zoom into track
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ZoomIn()
        ' Clamped to 0..21. Each step rebuilds the URL and reloads the map.
        _zoomlevel = Math.Min(21, _zoomlevel + 1)
        buildMap()
    End Sub

    ''' <summary>
    ''' zoom out of track
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ZoomOut()
        _zoomlevel = Math.Max(0, _zoomlevel - 1)
        buildMap()
    End Sub

    ''' <summary>
    ''' event handler for zoom out button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnZoomOut_Click(sender As Object, e As EventArgs) Handles btnZoomOut.Click
        ZoomOut()
    End Sub

    ''' <summary>
    ''' event handler for zoom in button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnZoomIn_Click(sender As Object, e As EventArgs) Handles btnZoomIn.Click
        ZoomIn()
    End Sub
End Class
End Namespace
