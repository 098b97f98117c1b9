' Builds OxyPlot column charts that compare the workspace's sets across several loaded work files.
' Fill clears the panel and rebuilds every chart. It first adds one combined percentage chart,
' then one concentration chart for each set that is visible and not ChildOnly. Set data is matched
' by position: workspace set i is read as Sets(i) of every work file, so their set lists must line
' up. The charts are redrawn through the workspace events and the update methods. init must run
' first, because Fill reads _workspace.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports OxyPlot
Imports OxyPlot.Axes
Imports OxyPlot.Series
Imports PlotView = OxyPlot.Wpf.PlotView

Public Class ctrlMultiFileStatistics
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Declared WithEvents so that updateAll's Handles clause subscribes to this controller's
    ''' events whenever it is assigned.
    ''' </summary>
    WithEvents _workspace As WorkspaceController
    Private _workfiles As List(Of WorkFile) = New List(Of WorkFile)

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Maps each set name to its PlotView, plus the fixed key "AllPercentages" for the combined
    ''' chart. Fill empties it before every rebuild.
    ''' </summary>
    Private _graphs As Dictionary(Of String, PlotView) = New Dictionary(Of String, PlotView)

    ''' <summary>
    ''' Only stores the references and draws nothing. The first chart appears when one of the
    ''' handled workspace events, or an update method, calls Fill.
    ''' </summary>
    Public Sub init(ByVal workfiles As List(Of WorkFile), ByVal workspace As WorkspaceController)
        Me._workspace = workspace
        Me._workfiles = workfiles
    End Sub

    Private Sub Fill()
        ' Both the map and the panel are cleared first, so that a rebuild never meets a key that
        ' is still there and never stacks duplicate charts.
        _graphs.Clear()
        _panel.Children.Clear()
        createAllPercentagesGraph()

        For i = 0 To _workspace.Sets.Count - 1

            Dim s = _workspace.Sets(i)
            If s.Visible And Not s.ChildOnly Then

                Dim graph = New PlotView
                ' Height is capped at 1.5 times the control's current width. For example, a width
                ' of 400 gives a cap of 600. The floor is 250.
                graph.MaxHeight = Me.ActualWidth * 1.5
                graph.MinHeight = 250

                ' Add throws if two shown sets share a name, so names must be unique among the
                ' charted sets.
                Me._graphs.Add(s.Name, graph)

                Dim barSource As New Collection(Of MultiFileBarDataInfo)

                For Each wf In _workfiles
                    ' Share of the file's particles in this set. For example, 30 of 200 particles
                    ' gives 30 / 200 * 100 = 15.
                    Dim Percentages As String = wf.Sets(i).ParticleIndices.Length / wf.Datafile.SplittedParticles.Count * 100
                    barSource.Add(New MultiFileBarDataInfo(wf.TitleID, wf.Sets(i).ParticleIndices.Length, wf.Sets(i).Concentration(wf.WorkspaceController.ConcentrationMode), Percentages))
                Next

                Dim category1 = New CategoryAxis() With {
                    .Title = "Files",
                    .LabelField = "Label",
                    .ItemsSource = barSource
                }

                Dim Concentrations = New LinearAxis() With {.Position = AxisPosition.Left, .Title = "Particles/μL", .Minimum = 0, .MajorGridlineStyle = LineStyle.Automatic, .MinorGridlineStyle = LineStyle.Automatic}
                ' ValueField and LabelField bind by property name to MultiFileBarDataInfo, so
                ' renaming those properties breaks the charts without any compile error.
                Dim barSeries As New ColumnSeries With {.Title = "Concentration", .ValueField = "Concentrations", .ItemsSource = barSource, .LabelPlacement = LabelPlacement.Inside, .LabelFormatString = "{0:0.0}"}

                Dim mdl As New OxyPlot.PlotModel()
                mdl.Title = s.Name
                mdl.Axes.Add(Concentrations)
                mdl.Axes.Add(category1)
                mdl.Series.Add(barSeries)
                Me._graphs(s.Name).Model = mdl

                Dim lst As New List(Of OxyColor)

                ' A one-colour DefaultColors list makes the single series take the set's own
                ' colour.
                lst.Add(OxyColor.FromArgb(s.colorOfSet.A, s.colorOfSet.R, s.colorOfSet.G, s.colorOfSet.B))

                Me._graphs(s.Name).Model.DefaultColors = lst

                _panel.Children.Add(graph)
            End If
        Next

    End Sub

    Private Sub createAllPercentagesGraph()
        Dim graph = New PlotView
        graph.MaxHeight = Me.ActualWidth * 1.5
        graph.MinHeight = 250

        Dim AllPercentageGraphs As New PlotModel()
        Dim lst As New List(Of OxyColor)

        ' Colours are collected with the same filter and order as the series added below, so the
        ' k-th series gets the k-th colour.
        For i = 0 To _workspace.Sets.Count - 1
            Dim set1 = _workspace.Sets(i)
            If set1.Visible And Not set1.ChildOnly Then


                lst.Add(OxyColor.FromArgb(set1.colorOfSet.A, set1.colorOfSet.R, set1.colorOfSet.G, set1.colorOfSet.B))
            End If
        Next

        ' The category axis takes one label per file, in _workfiles order. In this chart, each
        ' series item's Label holds the set name, which the axis does not use.
        Dim labelSource As New Collection(Of LabelsBarData)

        For Each wf In _workfiles
            labelSource.Add(New LabelsBarData(wf.TitleID))
        Next

        For i = 0 To _workspace.Sets.Count - 1

            Dim s = _workspace.Sets(i)
            If s.Visible And Not s.ChildOnly Then
                Dim barSource As New Collection(Of MultiFileBarDataInfo)

                For Each wf In _workfiles

                    Dim Percentages As String = wf.Sets(i).ParticleIndices.Length / wf.Datafile.SplittedParticles.Count * 100
                    ' Each series holds one item per file, so the column at category position j
                    ' belongs to file j.
                    barSource.Add(New MultiFileBarDataInfo(s.Name, wf.Sets(i).ParticleIndices.Length, wf.Sets(i).Concentration(wf.WorkspaceController.ConcentrationMode), Percentages))
                Next

                Dim Percentage = New ColumnSeries With {.Title = s.Name, .ValueField = "Percentages", .ItemsSource = barSource, .LabelFormatString = "{0:0.0}", .LabelPlacement = LabelPlacement.Outside}
                AllPercentageGraphs.Series.Add(Percentage)

            End If

        Next


        Dim PercentageAxis = New LinearAxis() With {.Position = AxisPosition.Left, .Title = "%", .Minimum = 0, .MajorGridlineStyle = LineStyle.Automatic, .MinorGridlineStyle = LineStyle.Automatic}

        Dim category1 = New CategoryAxis() With {
            .Title = "Files",
            .LabelField = "Label",
            .ItemsSource = labelSource
        }
        AllPercentageGraphs.Axes.Add(category1)

        AllPercentageGraphs.Axes.Add(PercentageAxis)

        AllPercentageGraphs.Title = "Percentages"

        graph.Model = AllPercentageGraphs


        graph.Model.DefaultColors = lst
        Me._graphs.Add("AllPercentages", graph)
        _panel.Children.Add(graph)
    End Sub

    ''' <summary>
    ''' Any of these three workspace events triggers a full rebuild.
    ''' </summary>
    Public Sub updateAll() Handles _workspace.UpdateSets, _workspace.WorkFileClosed, _workspace.updateMultiFileStats
        Fill()
    End Sub

    Public Sub updateParticleSelected()
    End Sub

    Public Sub updateSetsVisibleChanged()
        Fill()
    End Sub

    Public Sub updateSetsNameChanged()
        Fill()
    End Sub

    Public Sub updateSetsIndicesChanged()
        Fill()
    End Sub

    Public Sub updateSetsColorChange()
        Fill()
    End Sub

    Public Sub updateActiveSetChanged()
    End Sub

    Private Sub ctrlMultiFileStatistics_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Queued on the dispatcher so it runs after loading finishes. It resets the zoom of the
        ' per-set charts only, since the combined chart is keyed "AllPercentages".
        Dispatcher.BeginInvoke(Sub()
                                   If Not _workspace Is Nothing Then
                                       For Each set1 In _workspace.Sets
                                           If set1.Visible And Not set1.ChildOnly Then
                                               If _graphs.ContainsKey(set1.Name) Then
                                                   _graphs(set1.Name).ZoomAllAxes(1.0)
                                               End If
                                           End If
                                       Next
                                   End If
                               End Sub)
    End Sub

    Private Sub _PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        ' Late-bound call on sender: a click gives the sender keyboard focus unless focus is
        ' already inside it.
        If Not sender.IsKeyboardFocusWithin Then sender.Focus()
    End Sub

End Class

''' <summary>
''' Item type that only carries a file's title for the combined chart's category axis.
''' </summary>
Public Class LabelsBarData
    Public Sub New(ByVal lbl As String)
        Label = lbl
    End Sub
    Public Property Label As String
End Class

''' <summary>
''' One bar's data: the label, the particle count, the concentration in the file's concentration
''' mode, and the percentage of the file's particles.
''' </summary>
Public Class MultiFileBarDataInfo
    Public Sub New(ByVal lbl As String, ByVal cnts As Integer, ByVal ccs As Double, percentages As Double)
        Label = lbl
        Counts = cnts
        Concentrations = ccs
        Me.Percentages = percentages
    End Sub
    Public Property Label As String
    Public Property Counts As Integer
    Public Property Concentrations As Double
    Public Property Percentages As Double
End Class
