' Shows a single series of points as a blue line with plus markers in a docked ZedGraph control,
' with grids, axis titles and the description as legend. The two copy buttons put either the
' plotted points as tab-separated text or the rendered pane as an image on the clipboard. The text
' export reads the first curve, the one the constructor added, so it depends on that curve being
' at position zero.
Imports log4net
Imports ZedGraph
Imports SolraVik.GUI

Public Class SensorGraph
    Sub New(Points As PointPairList, Xlabel As String, Ylabel As String, Description As String)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Dock = DockStyle.Fill

        Dim gp As GraphPane = Graph.GraphPane

        Dim myCurve As LineItem = gp.AddCurve(Description, Points, Color.Blue, SymbolType.Plus)

        myCurve.Line.Width = 2.0F
        myCurve.Symbol.Size = 6
        myCurve.Symbol.Border.Width = 1

        TextBox.Text = Description
        ' Set the titles and axis labels
        gp.XAxis.Title.Text = Xlabel
        gp.YAxis.Title.Text = Ylabel
        gp.Title.IsVisible = False

        ' No extra room past the largest X value, so the axis ends at the data.
        gp.XAxis.Scale.MaxGrace = 0

        gp.XAxis.MajorGrid.IsVisible = True
        gp.YAxis.MajorGrid.IsVisible = True
        gp.XAxis.MajorGrid.Color = Color.DarkGray
        gp.YAxis.MajorGrid.Color = Color.DarkGray
        gp.XAxis.MajorGrid.DashOff = 0
        gp.YAxis.MajorGrid.DashOff = 0
        gp.XAxis.MinorGrid.IsVisible = True
        gp.YAxis.MinorGrid.IsVisible = True
        gp.XAxis.MinorGrid.Color = Color.LightGray
        gp.YAxis.MinorGrid.Color = Color.LightGray
        gp.XAxis.MinorGrid.DashOff = 0
        gp.YAxis.MinorGrid.DashOff = 0

        gp.IsFontsScaled = False
        gp.XAxis.Title.FontSpec.IsBold = False
        gp.YAxis.Title.FontSpec.IsBold = False
        gp.XAxis.Scale.IsLabelsInside = False
        gp.YAxis.Scale.IsLabelsInside = False

        'Remove border
        gp.Border.IsVisible = False
        gp.Legend.Position = LegendPos.TopCenter
        gp.Legend.Border.IsVisible = False

        ' Pins the Y axis at zero when no point is negative; an empty list also passes, as
        ' TrueForAll returns True for it.
        If Points.TrueForAll(Function(point As PointPair) point.Y >= 0) Then
            Me.Graph.GraphPane.YAxis.Scale.Min = 0
        End If

        'Autoscale
        Graph.AxisChange()
        Graph.Refresh()

    End Sub


    Private Sub cmdCopy_Click(sender As Object, e As EventArgs) Handles cmdCopy.Click
        Dim dt As DataTable() = createDataTable()

        Dim column As DataColumn
        Dim row As DataRow

        Dim buffer As String = ""

        ' The first row is header
        For Each column In dt(0).Columns
            ' Each header and value is followed by a tab, so every line ends with a trailing tab
            ' before the newline.
            buffer = buffer & column.ColumnName & vbTab
        Next column
        buffer = buffer & vbNewLine

        For Each row In dt(0).Rows
            For Each column In dt(0).Columns
                buffer = buffer & row(column).ToString & vbTab
            Next column
            buffer = buffer & vbNewLine
        Next row

        Clipboard.SetText(buffer)
    End Sub
    Private Function createDataTable() As DataTable()
        ' A one-element array; only index 0 is filled and read.
        Dim dtArray As DataTable() = {New DataTable}
        Dim listValues As New List(Of String)

        Dim curve As CurveItem = Graph.GraphPane.CurveList(0)

        dtArray(0).Columns.Add(Graph.GraphPane.XAxis.Title.Text)
        dtArray(0).Columns.Add(Graph.GraphPane.YAxis.Title.Text)

        For i As Integer = 0 To curve.Points.Count - 1
            listValues.Clear()
            ' CStr formats numbers with the current culture, so the decimal separator follows the
            ' user's locale.
            listValues.Add(CStr(curve.Points(i).X))
            listValues.Add(CStr(curve.Points(i).Y))
            dtArray(0).Rows.Add(listValues.ToArray)
        Next

        Return dtArray

    End Function
    Private Sub cmdCopyImage_Click(sender As Object, e As EventArgs) Handles cmdCopyImage.Click
        Clipboard.SetImage(Graph.GraphPane.GetImage())

    End Sub
End Class
