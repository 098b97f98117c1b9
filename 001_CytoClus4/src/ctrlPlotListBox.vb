' Builds a list box of suggested dot plots for one instrument setting and raises PlotSelected with
' the definition behind the clicked row. A data provider supplies the definitions: PresetPlots
' builds a fixed set from channel types the machine has, while PopularPlots reads usage counts,
' plot definitions and recently used plots from the settings directory and writes them back each
' time a plot is counted. The control calls init on the provider first, then keeps only
' definitions whose axes map to visible machine channels, storing each kept definition in
' _rowDefinitions so a row index maps to its definition. Usage is fed back through
' thisPlotIsAdded, which only a PopularPlots provider acts on.
Imports SolraVik.PlotSettings

Public Class ctrlPlotListBox
    ''' <summary>
    ''' Shared logger; checkEntry uses it to record an exception raised while an entry is checked,
    ''' and that entry then counts as failing the check.
    ''' </summary>
    Private Shared _log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Base for the sources of list entries. init must run before Definitions or StringList are
    ''' read, and the control reads both lists by the same index, so an override has to keep names
    ''' and definitions in the same order.
    ''' </summary>
    Public MustInherit Class PlotListBoxDataProvider
        Public MustOverride Sub init(ByVal machineInfo As SolraVik.CytoSettings.SolraVikSetting)

        Public MustOverride ReadOnly Property StringList As List(Of String)
        Public MustOverride ReadOnly Property Definitions As List(Of DotPlotDefinition)

        ''' <summary>
        ''' Filters out presets with a non existing channel or a channel of which the channelType does not exist for the used instrument.
        ''' </summary>
        ''' <param name="originalList"></param>
        ''' <param name="machine"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function FilterPresets(ByVal originalList As List(Of DotPlotDefinition), ByVal machine As SolraVik.CytoSettings.SolraVikSetting) As List(Of DotPlotDefinition)
            ' Each definition is rebuilt, not copied: both axes are mapped onto this machine, and
            ' the definition is kept only if both map. A SingleAxis maps through getFilteredAxis,
            ' and a RatioAxis maps only if its numerator and denominator both map to axes with a
            ' channel. For example, a preset whose x axis is a ratio with a numerator channel the
            ' machine lacks, and with no channel of the same type, is dropped from the result.
            Dim filteredList As New List(Of DotPlotDefinition)
            For i As Integer = 0 To originalList.Count - 1
                'Get the original x and y axis
                Dim original_xAxis As SolraVik.Data.Analysis.SingleAxis = TryCast(originalList(i).xAxis, SolraVik.Data.Analysis.SingleAxis)
                Dim original_yAxis As SolraVik.Data.Analysis.SingleAxis = TryCast(originalList(i).yAxis, SolraVik.Data.Analysis.SingleAxis)

                'Check if the X axis of this definition is composed of a valid channel.
                Dim filtered_xAxis As SolraVik.Data.Analysis.Axis = Nothing
                ' A SingleAxis with no channel leaves filtered_xAxis as Nothing, which drops the
                ' whole definition at the end of the loop body.
                If Not Object.Equals(original_xAxis, Nothing) Then
                    If Not original_xAxis.Channel Is Nothing Then filtered_xAxis = getFilteredAxis(original_xAxis, machine)
                Else
                    Dim original_xAxis_ratio As SolraVik.Data.Analysis.RatioAxis = TryCast(originalList(i).xAxis, SolraVik.Data.Analysis.RatioAxis)
                    If Not Object.Equals(original_xAxis_ratio, Nothing) Then
                        Dim filtered_num As SolraVik.Data.Analysis.SingleAxis = getFilteredAxis(original_xAxis_ratio.AxisNumerator, machine)
                        Dim filtered_denom As SolraVik.Data.Analysis.SingleAxis = getFilteredAxis(original_xAxis_ratio.AxisDenominator, machine)
                        ' Both parts must have mapped and carry a channel; otherwise
                        ' filtered_xAxis stays Nothing and the definition is dropped.
                        If Not Object.Equals(filtered_num, Nothing) AndAlso Not Object.Equals(filtered_denom, Nothing) AndAlso (Not filtered_num.Channel Is Nothing And Not filtered_denom.Channel Is Nothing) Then
                            filtered_xAxis = New SolraVik.Data.Analysis.RatioAxis(filtered_num, filtered_denom)
                        End If
                    Else
                        ' An axis that is neither a SingleAxis nor a RatioAxis stops the whole
                        ' filtering with an exception instead of just skipping that definition.
                        Throw New NotImplementedException(String.Format("A preset with an unknown type was found: {0}", originalList(i).xAxis.Name))
                    End If
                End If

                'Check if the Y axis of this definition is composed of a valid channel.
                Dim filtered_yAxis As SolraVik.Data.Analysis.Axis = Nothing
                ' Mirrors the x axis handling above, so a change to one branch usually needs the
                ' same change in the other.
                If Not Object.Equals(original_yAxis, Nothing) Then
                    If Not original_yAxis.Channel Is Nothing Then filtered_yAxis = getFilteredAxis(original_yAxis, machine)
                Else
                    Dim original_yAxis_ratio As SolraVik.Data.Analysis.RatioAxis = TryCast(originalList(i).yAxis, SolraVik.Data.Analysis.RatioAxis)
                    If Not Object.Equals(original_yAxis_ratio, Nothing) Then
                        Dim filtered_num As SolraVik.Data.Analysis.SingleAxis = getFilteredAxis(original_yAxis_ratio.AxisNumerator, machine)
                        Dim filtered_denom As SolraVik.Data.Analysis.SingleAxis = getFilteredAxis(original_yAxis_ratio.AxisDenominator, machine)
                        If Not Object.Equals(filtered_num, Nothing) AndAlso Not Object.Equals(filtered_denom, Nothing) AndAlso (Not filtered_num.Channel Is Nothing And Not filtered_denom.Channel Is Nothing) Then
                            filtered_yAxis = New SolraVik.Data.Analysis.RatioAxis(filtered_num, filtered_denom)
                        End If
                    Else
                        Throw New NotImplementedException(String.Format("A preset with an unknown type was found: {0}", originalList(i).yAxis.Name))
                    End If
                End If

                'If both filtered axis exist, then the definition can be added to the filtered list
                If Not Object.Equals(filtered_xAxis, Nothing) AndAlso Not Object.Equals(filtered_yAxis, Nothing) Then filteredList.Add(New SolraVik.PlotSettings.DotPlotDefinition(filtered_xAxis, filtered_yAxis))
            Next
            Return filteredList
        End Function

        ''' <summary>
        ''' The Try turns every failure into Nothing: a Nothing axis or channel, or an exception
        ''' from the machine lookups, gives the same result as a channel with no equivalent. Callers
        ''' therefore cannot tell a failed lookup from a missing channel. The returned axis is
        ''' always a new SingleAxis keeping the original parameter.
        ''' </summary>
        Private Function getFilteredAxis(ByVal originalAxis As SolraVik.Data.Analysis.SingleAxis, ByVal machine As SolraVik.CytoSettings.SolraVikSetting) As SolraVik.Data.Analysis.SingleAxis
            Try
                'If the channel in the SingleAxis object exists in the Machine object, return the SingleAxis object.
                'Otherwise, try to generate a new SingleAxis object with the channelType's equivalent channel from the machine object with the same parameter, and return the new object.
                'If no equivalent channel is found, the functions returns nothing.
                If Not Object.Equals(machine.getChannellistItem(originalAxis.Channel), Nothing) Then
                    Return New SolraVik.Data.Analysis.SingleAxis(originalAxis.Channel, originalAxis.Parameter, machine)
                ElseIf Not Object.Equals(machine.getChannellistItemByType(originalAxis.Channel.Channeltype), Nothing) Then
                    Return New SolraVik.Data.Analysis.SingleAxis(machine.getChannellistItemByType(originalAxis.Channel.Channeltype), originalAxis.Parameter, machine)
                End If
            Catch ex As Exception

            End Try
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Provides a fixed set of default plots described by channel type and parameter selector, so
    ''' the same presets resolve to whatever channels the current machine has for those types.
    ''' </summary>
    Public Class PresetPlots
        Inherits PlotListBoxDataProvider

        ''' <summary>
        ''' Empty until init runs; init replaces the whole list.
        ''' </summary>
        Private _plots As List(Of DotPlotDefinition)

        Public Sub New()
            _plots = New List(Of DotPlotDefinition)
        End Sub

        Public Overrides ReadOnly Property Definitions() As List(Of DotPlotDefinition)
            Get
                Return _plots
            End Get

        End Property

        ''' <summary>
        ''' Names are taken from _plots in order, so entry i here belongs to Definitions(i), which
        ''' the control relies on when it fills rows.
        ''' </summary>
        Public Overrides ReadOnly Property StringList() As List(Of String)
            Get
                Dim retList As New List(Of String)
                For Each def In _plots
                    retList.Add(def.Name)
                Next
                Return retList
            End Get
        End Property

        ''' <summary>
        ''' Replaces any earlier presets, so calling init again with another machine rebuilds the
        ''' list for that machine.
        ''' </summary>
        Public Overrides Sub init(ByVal machineInfo As SolraVik.CytoSettings.SolraVikSetting)
            _plots = loadDefaultsForMachine(machineInfo)
        End Sub

        ''' <summary>
        ''' Generates a List of DotplotDefinition based on channeltype.
        ''' This is to find the proper channels when switching lasers etc.
        ''' </summary>
        ''' <param name="machine"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function loadDefaultsForMachine(ByVal machine As SolraVik.CytoSettings.SolraVikSetting) As List(Of DotPlotDefinition)
            ' Each preset is built in its own Try so that a preset whose construction raises a
            ' NullReferenceException is skipped while the others are still added. Only
            ' NullReferenceException is caught; any other exception leaves this function and
            ' reaches init. The result holds between zero and nine definitions, in the order
            ' written here.
            Dim defaults As New List(Of DotPlotDefinition)

            Try
                defaults.Add(New DotPlotDefinition(New SolraVik.Data.Analysis.SingleAxis(machine.getChannellistItemByType(CType(1, SolraVik.CytoSettings.ChannelTypesEnum)), CType(0, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine),
                                                   New SolraVik.Data.Analysis.SingleAxis(machine.getChannellistItemByType(CType(1, SolraVik.CytoSettings.ChannelTypesEnum)), CType(1, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine)))
            Catch ex As NullReferenceException

            End Try

            Try
                defaults.Add(New DotPlotDefinition(New SolraVik.Data.Analysis.SingleAxis(machine.getChannellistItemByType(CType(4, SolraVik.CytoSettings.ChannelTypesEnum)), CType(0, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine),
                                                   New SolraVik.Data.Analysis.SingleAxis(machine.getChannellistItemByType(CType(5, SolraVik.CytoSettings.ChannelTypesEnum)), CType(1, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine)))
            Catch ex As NullReferenceException

            End Try

            Try
                ' The y axis here is a RatioAxis built directly from two channels with a parameter
                ' selector each, not from two SingleAxis objects.
                defaults.Add(New DotPlotDefinition(New SolraVik.Data.Analysis.SingleAxis(machine.getChannellistItemByType(CType(4, SolraVik.CytoSettings.ChannelTypesEnum)), CType(3, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine),
                                                   New SolraVik.Data.Analysis.RatioAxis(machine.getChannellistItemByType(CType(5, SolraVik.CytoSettings.ChannelTypesEnum)), CType(1, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine.getChannellistItemByType(CType(1, SolraVik.CytoSettings.ChannelTypesEnum)), CType(1, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine)))
            Catch ex As NullReferenceException

            End Try

            Try
                defaults.Add(New DotPlotDefinition(New SolraVik.Data.Analysis.SingleAxis(machine.getChannellistItemByType(CType(1, SolraVik.CytoSettings.ChannelTypesEnum)), CType(8, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine),
                                                   New SolraVik.Data.Analysis.SingleAxis(machine.getChannellistItemByType(CType(1, SolraVik.CytoSettings.ChannelTypesEnum)), CType(6, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine)))
            Catch ex As NullReferenceException

            End Try

            Try
                defaults.Add(New DotPlotDefinition(New SolraVik.Data.Analysis.SingleAxis(machine.getChannellistItemByType(CType(4, SolraVik.CytoSettings.ChannelTypesEnum)), CType(6, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine),
                                                   New SolraVik.Data.Analysis.SingleAxis(machine.getChannellistItemByType(CType(5, SolraVik.CytoSettings.ChannelTypesEnum)), CType(6, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine)))
            Catch ex As NullReferenceException

            End Try

            Try
                defaults.Add(New DotPlotDefinition(New SolraVik.Data.Analysis.SingleAxis(machine.getChannellistItemByType(CType(1, SolraVik.CytoSettings.ChannelTypesEnum)), CType(4, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine),
                                                   New SolraVik.Data.Analysis.SingleAxis(machine.getChannellistItemByType(CType(1, SolraVik.CytoSettings.ChannelTypesEnum)), CType(7, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine)))
            Catch ex As NullReferenceException

            End Try

            Try
                defaults.Add(New DotPlotDefinition(New SolraVik.Data.Analysis.RatioAxis(machine.getChannellistItemByType(CType(1, SolraVik.CytoSettings.ChannelTypesEnum)), CType(0, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine.getChannellistItemByType(CType(1, SolraVik.CytoSettings.ChannelTypesEnum)), CType(8, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine),
                                                   New SolraVik.Data.Analysis.RatioAxis(machine.getChannellistItemByType(CType(5, SolraVik.CytoSettings.ChannelTypesEnum)), CType(0, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine.getChannellistItemByType(CType(5, SolraVik.CytoSettings.ChannelTypesEnum)), CType(8, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine)))
            Catch ex As NullReferenceException

            End Try

            Try
                defaults.Add(New DotPlotDefinition(New SolraVik.Data.Analysis.RatioAxis(machine.getChannellistItemByType(CType(7, SolraVik.CytoSettings.ChannelTypesEnum)), CType(1, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine.getChannellistItemByType(CType(5, SolraVik.CytoSettings.ChannelTypesEnum)), CType(1, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine),
                                                   New SolraVik.Data.Analysis.RatioAxis(machine.getChannellistItemByType(CType(6, SolraVik.CytoSettings.ChannelTypesEnum)), CType(1, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine.getChannellistItemByType(CType(5, SolraVik.CytoSettings.ChannelTypesEnum)), CType(1, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine)))
            Catch ex As NullReferenceException

            End Try

            Try
                defaults.Add(New DotPlotDefinition(New SolraVik.Data.Analysis.SingleAxis(machine.getChannellistItemByType(CType(7, SolraVik.CytoSettings.ChannelTypesEnum)), CType(2, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine),
                                                   New SolraVik.Data.Analysis.SingleAxis(machine.getChannellistItemByType(CType(4, SolraVik.CytoSettings.ChannelTypesEnum)), CType(2, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector), machine)))
            Catch ex As NullReferenceException

            End Try

            ' This order becomes the row order in the list box, less any preset the control's
            ' checkEntry rejects.
            Return defaults
        End Function
    End Class

    ''' <summary>
    ''' Tracks how often each plot is used and which distinct plots were used last, and keeps both
    ''' across runs through files in the settings directory.
    ''' </summary>
    Public Class PopularPlots
        Inherits PlotListBoxDataProvider
        ''' <summary>
        ''' Parallel to _frequencies: index i in both lists refers to the same plot, which
        ''' countThisPlot keeps by appending to both together.
        ''' </summary>
        Private _plots As New List(Of DotPlotDefinition)
        Private _frequencies As New List(Of Integer)
        ''' <summary>
        ''' Oldest first; countThisPlot removes from index 0 once more than three entries are held.
        ''' </summary>
        Private _recentlyUsed As New List(Of DotPlotDefinition)

        Public Sub New()

        End Sub

        Public Overrides ReadOnly Property Definitions() As List(Of DotPlotDefinition)
            Get
                ' Rebuilt on every read: recent plots first, then plots by descending count until
                ' the list holds eight entries. Distinct runs after that cap, with duplicates
                ' judged by DotplotDefComparer, so the result can be shorter than eight. Example:
                ' recent {A,B}, popular order A,C,D,E,F,G gives A,B,A,C,D,E,F,G, and Distinct
                ' removes the second A, leaving seven entries.
                Dim retList As New List(Of DotPlotDefinition)

                'First, add recently used plots.
                retList.AddRange(_recentlyUsed)

                'Order the plot indices, highest frequency first
                ' Sorting indices leaves _frequencies aligned with _plots. For example, counts
                ' {2,5,1} give the order {1,0,2}; equal counts keep their list order.
                Dim order = Enumerable.Range(0, _frequencies.Count).OrderByDescending(Function(i) _frequencies(i))

                'Pick 8 most popular
                For Each plotIndex As Integer In order
                    ' Indices come from _frequencies, so _plots must hold at least as many entries
                    ' as _frequencies.
                    retList.Add(_plots(plotIndex))
                    ' The count includes the recent plots added first, so they take up part of the
                    ' eight slots.
                    If retList.Count >= 8 Then Exit For
                Next

                Return retList.Distinct(New DotplotDefComparer).ToList
            End Get
        End Property


        ''' <summary>
        ''' Reading Definitions rebuilds the list, and Nothing entries are left out of the names.
        ''' </summary>
        Public Overrides ReadOnly Property StringList() As List(Of String)
            Get
                Dim retList As New List(Of String)
                For Each def In Definitions
                    If Not def Is Nothing Then
                        retList.Add(def.Name)
                    End If
                Next
                Return retList
            End Get
        End Property

        ''' <summary>
        ''' Each of the three files is loaded only if it exists, otherwise an empty list is used.
        ''' Only the recent plots are passed through FilterPresets for this machine; the counted
        ''' plots are checked later by the control's checkEntry.
        ''' </summary>
        Public Overrides Sub init(ByVal machineInfo As SolraVik.CytoSettings.SolraVikSetting)
            Dim freqFile As String = System.IO.Path.Combine(SolraVik.Dirs.stdSettingsDirPath, "frequencies.dat")
            If My.Computer.FileSystem.FileExists(freqFile) Then
                _frequencies = SolraVik.Serializing.Serializing.loadFromFile(freqFile)
            Else
                _frequencies = New List(Of Integer)
            End If

            Dim plotsFile As String = System.IO.Path.Combine(SolraVik.Dirs.stdSettingsDirPath, "plots.dat")
            If My.Computer.FileSystem.FileExists(plotsFile) Then
                _plots = SolraVik.Serializing.Serializing.loadFromFile(plotsFile)
            Else
                _plots = New List(Of DotPlotDefinition)
            End If

            Dim recentPlotsFile As String = System.IO.Path.Combine(SolraVik.Dirs.stdSettingsDirPath, "recentPlots.dat")
            If My.Computer.FileSystem.FileExists(recentPlotsFile) Then
                _recentlyUsed = FilterPresets(SolraVik.Serializing.Serializing.loadFromFile(recentPlotsFile), machineInfo)
            Else
                _recentlyUsed = New List(Of DotPlotDefinition)
            End If
        End Sub


        ''' <summary>
        ''' A plot is counted by Name but added to the recent list by DotplotDefComparer. A new name
        ''' is appended to both _plots and _frequencies with a count of one, keeping them parallel.
        ''' Example: recent {A,B,C}; counting D appends D and then removes A, leaving {B,C,D}, while
        ''' counting B leaves the recent list unchanged, since B is already present and keeps its
        ''' place. Every call ends by writing all three files.
        ''' </summary>
        Public Sub countThisPlot(ByVal def As DotPlotDefinition)
            'get index of plot in current list
            Dim plotIndex As Integer = _plots.FindIndex(Function(d As DotPlotDefinition) d.Name = def.Name)

            If plotIndex <> -1 Then
                'Count 1 to frequency
                _frequencies(plotIndex) += 1
            Else
                'not found, so add plot
                _plots.Add(def)
                _frequencies.Add(1)
            End If

            'Add to recently used list
            If Not _recentlyUsed.Contains(def, New DotplotDefComparer) Then
                _recentlyUsed.Add(def)
            End If

            ' One removal is enough, because each call adds at most one recent entry.
            If _recentlyUsed.Count > 3 Then _recentlyUsed.RemoveAt(0)

            'Save all
            Save()
        End Sub


        ''' <summary>
        ''' Uses the same three file names that init reads, so renaming one requires changing both
        ''' places.
        ''' </summary>
        Private Sub Save()
            'Save Lists to files
            SolraVik.Serializing.Serializing.SaveToFile(SolraVik.Dirs.stdSettingsDirPath & "\plots.dat", _plots)
            SolraVik.Serializing.Serializing.SaveToFile(SolraVik.Dirs.stdSettingsDirPath & "\frequencies.dat", _frequencies)
            SolraVik.Serializing.Serializing.SaveToFile(SolraVik.Dirs.stdSettingsDirPath & "\recentPlots.dat", _recentlyUsed)
        End Sub

    End Class

    ''' <summary>
    ''' Carries the definition behind the row the user selected.
    ''' </summary>
    Public Event PlotSelected(ByVal def As DotPlotDefinition)

    ''' <summary>
    ''' Kept so thisPlotIsAdded can pass usage back to the provider the control was built with.
    ''' </summary>
    Private _dataProvider As PlotListBoxDataProvider
    ''' <summary>The definitions behind the rows, in row order.</summary>
    Private _rowDefinitions As New List(Of DotPlotDefinition)

    ''' <summary>
    ''' init must run before the loop because both lists depend on it. A row is added only for a
    ''' definition checkEntry accepts, and that definition goes into _rowDefinitions at the same
    ''' time, so the list box index and the _rowDefinitions index stay equal even when entries are
    ''' skipped. For PopularPlots, Definitions and StringList are rebuilt on each access inside this
    ''' loop.
    ''' </summary>
    Public Sub New(ByVal machineInfo As SolraVik.CytoSettings.SolraVikSetting, ByVal dataProvider As PlotListBoxDataProvider)
        ' This call is required by the designer.
        InitializeComponent()
        _dataProvider = dataProvider

        ' Add any initialization after the InitializeComponent() call.
        _dataProvider.init(machineInfo)
        For i As Integer = 0 To dataProvider.Definitions.Count - 1
            If checkEntry(dataProvider.Definitions.Item(i), machineInfo) Then
                ListBox1.Items.Add(dataProvider.StringList.Item(i))
                _rowDefinitions.Add(dataProvider.Definitions.Item(i))
            End If
        Next
    End Sub


    ''' <summary>
    ''' Check if the available axes of the plot are present in this machine model.
    ''' </summary>
    ''' <param name="entry">Entry to be checked</param>
    ''' <param name="machineInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function checkEntry(ByVal entry As DotPlotDefinition, ByVal machineInfo As SolraVik.CytoSettings.SolraVikSetting) As Boolean
        ' Any exception from checkAxis, including the NotImplementedException for an unknown axis
        ' type, is logged and returns False, so a bad definition only loses its own row.
        Try
            Return checkAxis(entry.xAxis, machineInfo) AndAlso checkAxis(entry.yAxis, machineInfo)
        Catch ex As Exception
            _log.Error("Exception checking plot entry", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks if the given axis is present in the given solravikMachine.
    ''' </summary>
    ''' <param name="axis">Axis to check.</param>
    ''' <param name="machineInfo">Solravik machine to check against.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function checkAxis(ByVal axis As SolraVik.Data.Analysis.Axis, ByVal machineInfo As SolraVik.CytoSettings.SolraVikSetting) As Boolean
        ' No channel type substitution happens here, unlike in FilterPresets: a SingleAxis passes
        ' only if getChannellistItem finds its channel on the machine and that channel is marked
        ' visible. A RatioAxis passes only when both parts pass; the And evaluates both parts even
        ' when the first fails.
        If TypeOf (axis) Is SolraVik.Data.Analysis.SingleAxis Then
            Dim channel As SolraVik.CytoSettings.ChannelWrapper = CType(axis, SolraVik.Data.Analysis.SingleAxis).Channel
            If channel Is Nothing Then Return False
            Dim machineChannel As SolraVik.CytoSettings.ChannelWrapper = machineInfo.getChannellistItem(channel)
            Return Not machineChannel Is Nothing AndAlso machineChannel.ChannelInfo.visible
        ElseIf TypeOf (axis) Is SolraVik.Data.Analysis.RatioAxis Then
            Return checkAxis(CType(axis, SolraVik.Data.Analysis.RatioAxis).AxisDenominator, machineInfo) And checkAxis(CType(axis, SolraVik.Data.Analysis.RatioAxis).AxisNumerator, machineInfo)
        Else
            Throw New NotImplementedException
        End If
    End Function

    ''' <summary>
    ''' Only a PopularPlots provider records use; for any other provider the call does nothing.
    ''' Counts are saved to disk, but the rows already shown are not rebuilt.
    ''' </summary>
    Public Sub thisPlotIsAdded(ByVal def As DotPlotDefinition)
        Dim counter As PopularPlots = TryCast(_dataProvider, PopularPlots)
        If Not Object.Equals(counter, Nothing) Then
            counter.countThisPlot(def)
        End If
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' SelectedIndex is -1 when the selection is cleared, so no event is raised then; otherwise
        ' the row index picks the matching entry from _rowDefinitions.
        If ListBox1.SelectedIndex <> -1 Then
            RaiseEvent PlotSelected(_rowDefinitions(ListBox1.SelectedIndex))
        End If
    End Sub

End Class
