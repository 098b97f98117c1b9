Imports ZedGraph
Imports SolraVik.Data.ParticleHandling

''' <summary>
''' Whether changeParticle tells its listeners through particleChanged. Suppress is for changes
''' that come from the listeners themselves.
''' </summary>
Public Enum ChangeEvents
    Suppress
    Raise
End Enum

''' <summary>
''' The particle viewer: the pulse shape of one particle per visible channel, browsing through the
''' particles of the selected set, and marking particles.
''' </summary>
Public Class ctrlPartViewPort

    ''' <summary>
    ''' Shared, so every particle viewer draws with the same settings (edited in the preferences).
    ''' </summary>
    Private Shared _layoutSettings As New PulseGraphProps

    Private _workfile As WorkFile
    Private _particle As Particle
    Private _range As Integer() = {}
    Private _lengthLabel As New TextObj("", 0.01, 0.01, CoordType.PaneFraction, AlignH.Left, AlignV.Top)

    Public Event particleChanged(ByVal p As Particle)
    Public Event particleMarked(ByVal id As Integer)
    Public Event particleUnMarked(ByVal index As Integer)

    Public Shared ReadOnly Property mySettings() As PulseGraphProps
        Get
            Return _layoutSettings
        End Get
    End Property

    Public Sub init(ByVal wf As WorkFile)
        _workfile = wf
    End Sub

    ''' <summary>
    ''' Drops the work file, so a closed viewer does not keep it alive.
    ''' </summary>
    Public Sub ResetWorkfileReference()
        _workfile = Nothing
    End Sub

    ''' <summary>
    ''' The IDs of the particles the previous and next buttons go through.
    ''' </summary>
    Public Sub changeParticleRange(ByVal particleIDs As Integer())
        _range = particleIDs
        updateNavigation()
    End Sub

    Public Sub changeParticle(ByVal p As Particle, ByVal ev As ChangeEvents)
        _particle = p
        plot()
        updateNavigation()
        If ev = ChangeEvents.Raise Then
            RaiseEvent particleChanged(p)
        End If
    End Sub

    Private Sub plot()
        Dim pane As GraphPane = pulseGraph.GraphPane
        pane.CurveList.Clear()
        pane.GraphObjList.Clear()
        picThumb.Visible = False
        If _particle Is Nothing Then
            pane.Title.Text = ""
        Else
            pane.Title.Text = String.Format("Particle {0}", _particle.ID)
            Dim channels = _particle.CytoSettings.ChannelList
            For i = 0 To _particle.ChannelData.Length - 1
                If channels(i).ChannelInfo IsNot Nothing AndAlso channels(i).ChannelInfo.visible Then
                    Dim data As Single() = _particle.ChannelData(i).Data
                    Dim points As New PointPairList
                    For s = 0 To data.Length - 1
                        points.Add(s, data(s))
                    Next
                    Dim curve As LineItem = pane.AddCurve(channels(i).ToString(), points, channels(i).DefaultColor, SymbolType.None)
                    curve.Line.Style = channels(i).DefaultLineTypeDashStyle
                    curve.Line.IsSmooth = mySettings.CurvesAntiAliasing
                    curve.Line.SmoothTension = mySettings.SmoothTension
                End If
            Next
            _lengthLabel.Text = String.Format("Length: {0}", _particle.Length)
            If mySettings.ShowArrivalTime Then
                _lengthLabel.Text &= String.Format("{0}Arrival time: {1:0.000} s", vbLf, _particle.TimeOfArrivalRelative)
            End If
            If mySettings.ShowIIFThumb AndAlso _particle.hasImage Then
                picThumb.Image = CType(_particle, ImagedParticle).Image
                picThumb.Visible = True
            End If
        End If
        pane.YAxis.Title.Text = "Signal (mV)"
        mySettings.ApplySettingsToGraphPane(pane, _lengthLabel)
        pulseGraph.IsAntiAlias = mySettings.CurvesAntiAliasing
        pulseGraph.AxisChange()
        pulseGraph.Invalidate()
    End Sub

    Private Sub updateNavigation()
        Dim pos As Integer = If(_particle Is Nothing, -1, Array.IndexOf(_range, _particle.ID))
        lblPosition.Text = If(pos < 0, "-", (pos + 1).ToString()) & " / " & _range.Length
        btnPrevious.Enabled = pos > 0
        btnNext.Enabled = pos < _range.Length - 1
        btnMark.Enabled = _particle IsNot Nothing
        ' The work file holds the marked particles; without one, nothing shows as marked.
        btnMark.Checked = _particle IsNot Nothing AndAlso _workfile IsNot Nothing AndAlso isMarked(_particle.ID)
    End Sub

    Private Function isMarked(ByVal id As Integer) As Boolean
        Return _workfile.isMarked(id)
    End Function

    Private Function particleById(ByVal id As Integer) As Particle
        Return _workfile.Datafile.getParticleByID(id)
    End Function

    Private Sub btnPrevious_Click(sender As Object, e As EventArgs) Handles btnPrevious.Click
        changeParticle(particleById(_range(Array.IndexOf(_range, _particle.ID) - 1)), ChangeEvents.Raise)
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        ' With no particle of the range shown, IndexOf gives -1 and Next goes to the first one.
        Dim pos As Integer = If(_particle Is Nothing, -1, Array.IndexOf(_range, _particle.ID))
        changeParticle(particleById(_range(pos + 1)), ChangeEvents.Raise)
    End Sub

    Private Sub btnMark_Click(sender As Object, e As EventArgs) Handles btnMark.Click
        ' CheckOnClick has already toggled the button.
        If btnMark.Checked Then
            RaiseEvent particleMarked(_particle.ID)
        Else
            RaiseEvent particleUnMarked(_particle.ID)
        End If
    End Sub
End Class
