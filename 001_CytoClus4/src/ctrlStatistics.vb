' Builds a one-column text summary of a measurement in a grid. It covers the file, timing, volumes
' and particle counts, then smart-trigger or pre-sift settings and concentration. It then adds
' particle length and red fluorescence statistics, followed by trigger, pump, block size and
' channel sensitivity settings. Every value is read through the held WorkFile, so the public
' Initialize stores the workspace before the private overload rebuilds the grid. updateSetInfo
' later writes or appends three rows about the selected set, and changeWorkspace only swaps the
' held WorkFile without redrawing.
Imports SolraVik.Data
Imports System.Math
Public Class ctrlStatistics

#Region "fields"
    ''' <summary>
    ''' Source of every value shown; it must be set before the private Initialize or any helper
    ''' runs, since each reads through it directly.
    ''' </summary>
    Dim _workfile As WorkFile
#End Region

#Region "(Re)initialize(s)"
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.


    End Sub

    Public Sub Initialize(ByVal filename As String, ByVal concMode As SolraVik.Data.ConcentrationModeEnum, ByVal workspace As WorkFile)
        ' Stored first because the overload below reads every value through _workfile.
        _workfile = workspace

        Initialize(filename, concMode)



    End Sub
    Private Sub Initialize(ByVal fileName As String, ByVal concMode As SolraVik.Data.ConcentrationModeEnum)
        ' Columns and rows are both cleared, so calling again rebuilds the summary rather than
        ' appending to it.
        ctrlStatGrid.Columns.Clear()
        ctrlStatGrid.Rows.Clear()
        ctrlStatGrid.Columns.Add("1", "")

        ctrlStatGrid.Rows.Add(String.Format("File: {0}", fileName))
        ' Teal marks the two section headings: this file row and the "Measurement settings" row.
        ctrlStatGrid.Rows(ctrlStatGrid.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.Teal

        ctrlStatGrid.Rows.Add(String.Format("Start: {0:f}", _workfile.Datafile.MeasurementInfo.MeasurementStart))
        ctrlStatGrid.Rows.Add(String.Format("Measurement duration: {0:f} sec", _workfile.Datafile.MeasurementInfo.ActualMeasureTime))

        ctrlStatGrid.Rows.Add(String.Format("Est. analyzed volume: {0:0.##} {1}L", _workfile.Datafile.analyzedVolume, "μ"c))
        ctrlStatGrid.Rows.Add(String.Format("Est. pumped volume: {0:0.##} {1}L", _workfile.Datafile.pumpedVolume, "μ"c))

        ctrlStatGrid.Rows.Add(String.Format("Particles: {0}", _workfile.Datafile.MeasurementInfo.NumberofSavedParticles, "μ"c))


        If (_workfile.Datafile.MeasurementSettings.SmartTriggeringEnabled) Then
            If Not (Object.Equals(_workfile.Datafile.MeasurementSettings.SmartTriggerSettings, Nothing)) Then
                ' Ratio of smart-triggered to saved particles shown as a percentage; for example,
                ' 250 of 1000 gives about 25.00 % with the p format's default two decimals.
                ctrlStatGrid.Rows.Add("Smart trigger ratio: " & String.Format("{0:p}", (_workfile.Datafile.MeasurementInfo.NumberofParticles_smartTriggered / _workfile.Datafile.MeasurementInfo.NumberofSavedParticles)))
                ' The first setting shares the heading row, and any further ones follow on their
                ' own rows from index 1.
                ctrlStatGrid.Rows.Add(String.Format("Smart trigger setting: {0} {1}, {2}", _workfile.Datafile.MeasurementSettings.SmartTriggerSettings(0).ChannelName, _workfile.Datafile.MeasurementSettings.SmartTriggerSettings(0).Parameter.ToString(), _workfile.Datafile.MeasurementSettings.SmartTriggerSettings(0).Minimum))
                If _workfile.Datafile.MeasurementSettings.SmartTriggerSettings.Length > 1 Then
                    For i = 1 To _workfile.Datafile.MeasurementSettings.SmartTriggerSettings.Length - 1
                        ctrlStatGrid.Rows.Add(String.Format("{0} {1}, {2}", _workfile.Datafile.MeasurementSettings.SmartTriggerSettings(i).ChannelName, _workfile.Datafile.MeasurementSettings.SmartTriggerSettings(i).Parameter.ToString(), _workfile.Datafile.MeasurementSettings.SmartTriggerSettings(i).Minimum))
                    Next
                End If
            End If
            ' Pre-sift settings use the same row labels and layout as smart-trigger settings, but
            ' the channel name comes from the Channel object's description.
            If Not (Object.Equals(_workfile.Datafile.MeasurementSettings.PreSiftSettings, Nothing)) Then
                ctrlStatGrid.Rows.Add("Smart trigger ratio: " & String.Format("{0:p}", (_workfile.Datafile.MeasurementInfo.NumberofParticles_smartTriggered / _workfile.Datafile.MeasurementInfo.NumberofSavedParticles)))
                ctrlStatGrid.Rows.Add(String.Format("Smart trigger setting: {0} {1}, {2}", _workfile.Datafile.MeasurementSettings.PreSiftSettings(0).Channel.Description, _workfile.Datafile.MeasurementSettings.PreSiftSettings(0).Parameter.ToString(), _workfile.Datafile.MeasurementSettings.PreSiftSettings(0).Minimum))
                If _workfile.Datafile.MeasurementSettings.PreSiftSettings.Length > 1 Then
                    For i = 1 To _workfile.Datafile.MeasurementSettings.PreSiftSettings.Length - 1
                        ctrlStatGrid.Rows.Add(String.Format("{0} {1}, {2}", _workfile.Datafile.MeasurementSettings.PreSiftSettings(i).Channel.Description, _workfile.Datafile.MeasurementSettings.PreSiftSettings(i).Parameter.ToString(), _workfile.Datafile.MeasurementSettings.PreSiftSettings(i).Minimum))
                    Next
                End If
            End If

        End If

        ctrlStatGrid.Rows.Add(String.Format("Concentration: {0:0.##} parts/μL", _workfile.Datafile.Concentration(concMode)))


        ' Collects the height of each particle's Length channel so getstat can give mean and
        ' standard deviation; getLengthRange reads the same values again for minimum and maximum.
        Dim lens(_workfile.Datafile.SplittedParticles.Length - 1) As Single
        For i = 0 To _workfile.Datafile.SplittedParticles.Length - 1
            lens(i) = _workfile.Datafile.SplittedParticles(i).getChannelByType(SolraVik.CytoSettings.ChannelTypesEnum.Length).Parameter(SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector.Height)
        Next
        Dim stat As Single() = getstat(lens)
        Dim range As Single() = getLengthRange()
        ' Printed as min to max, then μ = mean and σ = standard deviation; for example, lengths 2,
        ' 4 and 6 give "Length: 2 to 6, μ = 4 σ = 2".
        ctrlStatGrid.Rows.Add(String.Format("Length: {0:0.#} to {1:0.#}, {2} = {3:0.#} {4} = {5:0.#}", range(0), range(1), "μ"c, stat(0), "σ"c, stat(1)))

        Dim total As Single = getTotalFLRed()

        ctrlStatGrid.Rows.Add(String.Format("Total red fluorescence of all: {0:0.#}", total))


        ' The volume is shown in μL above, so multiplying by 1000 gives a per-mL figure; for
        ' example, a total of 500 over 250 μL gives 2000.
        ctrlStatGrid.Rows.Add(String.Format("Red fluorescence per ml: {0:0.##}", total * 1000 / _workfile.Datafile.analyzedVolume))
        ctrlStatGrid.Rows.Add("")
        ctrlStatGrid.Rows.Add("Measurement settings")
        ctrlStatGrid.Rows(ctrlStatGrid.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.Teal
        Dim trigChans As List(Of SolraVik.CytoSettings.channel) = _workfile.Datafile.MeasurementSettings.getTriggerChannels()
        ' No trigger row is written for zero channels; with several, each is listed under a
        ' heading, all showing the same level from getTriggerLevel1mV.
        If trigChans.Count = 1 Then
            ctrlStatGrid.Rows.Add(String.Format("Trigger: {0}, {1:0.#} mV", trigChans(0).Description, _workfile.Datafile.MeasurementSettings.getTriggerLevel1mV))
        ElseIf trigChans.Count > 1 Then
            ctrlStatGrid.Rows.Add(String.Format("Trigger:"))
            For Each chan As SolraVik.CytoSettings.channel In trigChans
                ctrlStatGrid.Rows.Add(String.Format("     {0},  {1:0.#} mV", chan.Description, _workfile.Datafile.MeasurementSettings.getTriggerLevel1mV))
            Next
        End If

        ctrlStatGrid.Rows.Add(String.Format("Samplepump speed: {0:0.##} {1}L/s", _workfile.Datafile.MeasurementSettings.SamplePompSpeed, "μ"c))

        ' The time-out count is appended only when maxTimeOuts is present.
        If Not Object.Equals(_workfile.Datafile.MeasurementInfo.maxTimeOuts, Nothing) Then
            ctrlStatGrid.Rows.Add(String.Format("Blocksize: {0} ({1} time-outs)", _workfile.Datafile.MeasurementSettings.BlockSize, _workfile.Datafile.MeasurementInfo.maxTimeOuts.Count))
        Else
            ctrlStatGrid.Rows.Add(String.Format("Blocksize: {0}", _workfile.Datafile.MeasurementSettings.BlockSize))
        End If
        If _workfile.Datafile.CytoSettings.getHasLowHighChannelChecks Then
            ctrlStatGrid.Rows.Add(String.Format("Channel sensitivities"))
            For i = 0 To _workfile.Datafile.CytoSettings.channels.Length - 1
                If _workfile.Datafile.CytoSettings.channels(i).visible Then
                    ' The flag list is fetched again for each visible channel and indexed by the
                    ' channel's position in channels, so the two must line up; True shows HS,
                    ' otherwise LS.
                    If _workfile.Datafile.MeasurementSettings.getSelectableHighLowChannelsonHigh(_workfile.Datafile.CytoSettings)(i) Then
                        ' The description and colon are left-aligned in 13 characters and the
                        ' label right-aligned in 4, so the HS and LS labels form a column.
                        ctrlStatGrid.Rows.Add(String.Format("     {0,-13}{1,4}", _workfile.Datafile.CytoSettings.channels(i).Description & ":", "HS"))
                    Else
                        ctrlStatGrid.Rows.Add(String.Format("     {0,-13}{1,4}", _workfile.Datafile.CytoSettings.channels(i).Description & ":", "LS"))
                    End If
                End If
            Next

        End If

        ' Removes the selection highlight the grid leaves after filling.
        ctrlStatGrid.ClearSelection()

    End Sub

    Sub New(ByVal filename As String, ByVal concMode As SolraVik.Data.ConcentrationModeEnum, ByVal workspace As WorkFile)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Initialize(filename, concMode, workspace)

    End Sub
#End Region

#Region "private subs"
    Private Function getTotalFLRed() As Single
        ' Sums the Area of each particle's FL channel; Nothing gives 0 for a Single, so an empty
        ' particle list totals 0.
        Dim total As Single = Nothing
        For i = 0 To _workfile.Datafile.SplittedParticles.Length - 1
            total += _workfile.Datafile.SplittedParticles(i).getChannelByType(SolraVik.CytoSettings.ChannelTypesEnum.FL).Parameter(SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector.Area)
        Next
        Return total
    End Function
    Private Function getLengthRange() As Single()
        ' Starts at +Infinity and 0, so an empty list returns {+Infinity, 0} and the reported
        ' maximum is never below 0.
        Dim small As Single = Single.PositiveInfinity
        Dim big As Single = 0
        For i = 0 To _workfile.Datafile.SplittedParticles.Length - 1
            Dim length As Single = _workfile.Datafile.SplittedParticles(i).getChannelByType(SolraVik.CytoSettings.ChannelTypesEnum.Length).Parameter(SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector.Height)
            If length > big Then
                big = length
            End If
            If length < small Then
                small = length
            End If
        Next
        Return {small, big}
    End Function
    ''' <summary>
    ''' Returns the mean in slot 0 and the sample standard deviation, divided by n - 1, in slot 1,
    ''' while slot 2 stays 0. A single value returns itself with a deviation of 0, which avoids
    ''' dividing by zero.
    ''' </summary>
    Public Shared Function getstat(ByVal alldata As Single()) As Single()
        Dim result(2) As Single
        If alldata.Length = 1 Then
            result(0) = alldata(0)
            result(1) = Nothing
            Return result
        End If
        'calculate the mean
        For i = 0 To alldata.Length - 1
            result(0) += alldata(i)
        Next
        result(0) /= alldata.Length
        'calculate the stdev
        For i = 0 To alldata.Length - 1
            result(1) += (alldata(i) - result(0)) ^ 2
        Next
        result(1) = Sqrt(result(1) / (alldata.Length - 1))
        Return result
    End Function

#End Region

#Region "public functions"
    Public Sub updateSetInfo()
        Dim found As Boolean = False
        Dim set_i As Integer = Nothing
        ' Scans every row, so if several contain "Current set" the last one wins; the two rows
        ' after it are taken as its particle count and concentration.
        For Each row As DataGridViewRow In ctrlStatGrid.Rows
            If Not Object.Equals(row.Cells(0).Value, Nothing) Then
                If CStr(row.Cells(0).Value).Contains("Current set") Then
                    found = True
                    set_i = row.Index
                End If
            End If
        Next
        If found Then 'info about current set is present in statistics.
            ctrlStatGrid.Rows(set_i).Cells(0).Value = "Current set: " & _workfile.SelectedSet.Name
            ctrlStatGrid.Rows(set_i).DefaultCellStyle.ForeColor = _workfile.SelectedSet.colorOfSet
            ctrlStatGrid.Rows(set_i + 1).Cells(0).Value = Enumerable.Count(_workfile.SelectedSet.ParticleIndices) & " particles"
            ctrlStatGrid.Rows(set_i + 2).Cells(0).Value = String.Format("Concentration of set: {0:0.##} parts/μL", _workfile.SelectedSet.Concentration(_workfile.WorkspaceController.ConcentrationMode))
        Else 'should not happen, but anyway.
            ' Appends a blank separator and three rows; since the first contains "Current set",
            ' later calls find it and update these rows in place, and the concentration row then
            ' gains its "Concentration of set:" label.
            If _workfile.SelectedSet IsNot Nothing Then
                ctrlStatGrid.Rows.Add()
                ctrlStatGrid.Rows.Add("Current set: " & _workfile.SelectedSet.Name)
                ctrlStatGrid.Rows(ctrlStatGrid.Rows.Count - 1).DefaultCellStyle.ForeColor = _workfile.SelectedSet.colorOfSet
                ctrlStatGrid.Rows.Add(Enumerable.Count(_workfile.SelectedSet.ParticleIndices) & " particles")
                ctrlStatGrid.Rows.Add(String.Format("{0:0.##} parts/μL", _workfile.SelectedSet.Concentration(_workfile.WorkspaceController.ConcentrationMode)))
            End If
        End If
    End Sub

    Public Sub changeWorkspace(ByVal newWorkspace As WorkFile)
        ' The grid keeps showing the old workspace's rows until Initialize or updateSetInfo is
        ' called.
        _workfile = newWorkspace
    End Sub

#End Region



End Class
