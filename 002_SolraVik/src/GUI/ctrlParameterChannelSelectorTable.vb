' Shows a grid of check boxes where each row is a particle parameter and each channel has its own
' column, so the user can choose parameters per channel. loadTable builds the grid from the
' channel list, with every box unchecked. It runs from the settings constructor or from
' initialize, which must be called after the parameterless constructor before the grid holds data.
' Header clicks and the three buttons change boxes in bulk. getSelectionArray reads the boxes back
' as a parameter-by-channel Boolean array.
Namespace GUI
Public Class ctrlParameterChannelSelectorTable
    ''' <summary>
    ''' Used only by loadTable to seed the rows with False. It is indexed (channel, parameter), the
    ''' reverse of the array getSelectionArray returns.
    ''' </summary>
    Private selected(,) As Boolean

    Public Sub New()

        ' This method is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Settings is taken ByRef but only its channel list is read.
    ''' </summary>
    Public Sub initialize(ByRef settings As CytoSettings.SolraVikSetting)
        loadTable(settings.ChannelList)
        tableParameterChannels.AllowUserToResizeColumns = True
        tableParameterChannels.AllowUserToOrderColumns = False
    End Sub

    Public Sub New(ByVal settings As CytoSettings.SolraVikSetting)

        ' This method is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        loadTable(settings.ChannelList)
        tableParameterChannels.AllowUserToResizeColumns = True
        tableParameterChannels.AllowUserToOrderColumns = False
    End Sub

    Public Function getSelectionArray() As Boolean(,)
        ' Column 0 holds the parameter names, so there is one array column fewer than grid columns
        ' besides the usual minus one. For example, 5 rows and 4 grid columns (3 channels) give
        ' array(4, 2), which is 5 by 3.
        Dim array(tableParameterChannels.RowCount - 1, tableParameterChannels.ColumnCount - 2) As Boolean
        For row = 0 To array.GetLength(0) - 1
            For column = 0 To array.GetLength(1) - 1
                ' The cell index is shifted by one to skip the name column.
                array(row, column) = CType(tableParameterChannels.Rows(row).Cells(column + 1).Value, Boolean)
            Next
        Next

        Return array
    End Function


    Private Sub loadTable(ByVal channels As List(Of CytoSettings.ChannelWrapper))
        ' The row count comes from the shared parameter name list, not from the settings.
        Dim numParams As Integer = Data.ParticleHandling.Channel.ChannelData.ParameterNames.Length

        ' The array is rebuilt on every call to match the channel count. The new array is all
        ' False, so every box starts clear.
        ReDim selected(channels.Count - 1, numParams - 1)

        Me.SuspendLayout()
        With Me.tableParameterChannels
            ' Clearing the columns lets a repeated call rebuild the grid for a new channel list.
            .Columns.Clear()

            'Add the names of the parameters in every row
            .Columns.Add("parameters", "")
            .Columns(0).Width = 120
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable

            'add a column to the datagridview for every channel
            For n As Integer = 0 To channels.Count - 1

                Dim column As New DataGridViewCheckBoxColumn
                ' The column name is the channel's list position, while the header shows the
                ' channel's text.
                column.Name = n.ToString
                column.HeaderText = channels(n).ToString
                column.ValueType = GetType(Boolean)

                .Columns.Add(column)

            Next


            'add all the rows: so add the parameters
            Dim objects(channels.Count) As Object

            For row As Integer = 0 To Data.ParticleHandling.Channel.ChannelData.ParameterNames.Length - 1
                objects(0) = Data.ParticleHandling.Channel.ChannelData.ParameterNames(row)
                For column As Integer = 0 To channels.Count - 1
                    ' Reads selected(channel, parameter), which is all False after the ReDim.
                    objects(column + 1) = selected(column, row)
                Next
                .Rows.Add(objects)
            Next
        End With
        Me.ResumeLayout()
    End Sub

    Private Sub selectChannel(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles tableParameterChannels.ColumnHeaderMouseClick
        ' Clicking the name column header does nothing.
        If e.ColumnIndex <> 0 Then
            ' Row 0 decides the toggle. If its box is checked, the whole column is cleared,
            ' otherwise the whole column is checked.
            Dim select_channel As Boolean = CBool(Not Me.tableParameterChannels.Rows(0).Cells(e.ColumnIndex).Value)
            For n As Integer = 0 To Me.tableParameterChannels.RowCount - 1
                Me.tableParameterChannels.Rows(n).Cells(e.ColumnIndex).Value = select_channel
            Next
        End If
    End Sub

    Private Sub tableParameterChannels_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles tableParameterChannels.RowHeaderMouseClick
        ' The first channel column decides the toggle for the whole row, the same way as a column
        ' header click.
        Dim select_parameter As Boolean = CBool(Not Me.tableParameterChannels.Rows(e.RowIndex).Cells(1).Value)
        For channel As Integer = 1 To Me.tableParameterChannels.ColumnCount - 1
            Me.tableParameterChannels.Rows(e.RowIndex).Cells(channel).Value = select_parameter
        Next
    End Sub

    Private Sub cmdClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClr.Click
        For channel As Integer = 1 To Me.tableParameterChannels.ColumnCount - 1
            For parameter As Integer = 0 To Me.tableParameterChannels.RowCount - 1
                Me.tableParameterChannels.Rows(parameter).Cells(channel).Value = False
            Next
        Next
    End Sub

    Private Sub cmdAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAll.Click
        For channel As Integer = 1 To Me.tableParameterChannels.ColumnCount - 1
            For parameter As Integer = 0 To Me.tableParameterChannels.RowCount - 1
                Me.tableParameterChannels.Rows(parameter).Cells(channel).Value = True
            Next
        Next
    End Sub

    Private Sub cmdDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefault.Click
        For channel As Integer = 1 To Me.tableParameterChannels.ColumnCount - 1
            For parameter As Integer = 0 To Me.tableParameterChannels.RowCount - 1
                ' Checks rows 0, 1 and the second-to-last row for every channel and clears the
                ' rest. With 10 rows that is rows 0, 1 and 8.
                If parameter = 0 OrElse parameter = 1 OrElse parameter = Me.tableParameterChannels.RowCount - 2 Then

                    Me.tableParameterChannels.Rows(parameter).Cells(channel).Value = True
                Else
                    Me.tableParameterChannels.Rows(parameter).Cells(channel).Value = False
                End If
            Next
        Next
    End Sub

End Class
End Namespace
