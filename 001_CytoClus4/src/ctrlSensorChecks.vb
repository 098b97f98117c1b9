' Shows the outcome of a data file's sensor checks as a grid of message and status icon, and gives
' the hosting form a pass flag and a double-click event. Initialize looks up the machine settings
' by the file's serial number, runs the checks against them and fills one row per check. It may
' then append an image-matching row. It clears the grid first, so it can be called again, and isOk
' reflects only the latest call.
Imports SolraVik
Imports SolraVik.Data
Imports SolraVik.CytoSettings.sensorChecks
Imports System.Windows.Forms.DataGridViewCell
Public Class ctrlSensorChecks

#Region "graphic elements"
    Dim _isOk As Boolean
#End Region

#Region "(Re)initialize(s)"
    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub New(ByRef datafile As DataFileWrapper)
        ' This call is required by the designer.
        InitializeComponent()

        ' Rows grow to fit their text and cells wrap, so the long messages of failed checks and
        ' the image-matching row stay readable.
        checksGridView.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        checksGridView.DefaultCellStyle.WrapMode = DataGridViewTriState.True

        ' Add any initialization after the InitializeComponent() call.
        Me.Initialize(datafile)
    End Sub
    ''' <summary>
    ''' Initialize data to the table
    ''' </summary>
    ''' <param name="datafile">Data file</param>
    Public Sub Initialize(ByRef datafile As DataFileWrapper)
        Dim settings As CytoSettings.SolraVikSetting = CytoSettings.Machines.getCytoSettings(datafile.CytoSettings.SerialNumber)
        Dim res As sensorCheckResult = CytoSettings.sensorChecks.sensordataOkay(datafile, settings)

        checksGridView.Rows.Clear()
        ' performedChecks and checkResults are read by the same index, and errorMessage is looked
        ' up by the check's name, so a failed check shows as "name: message".
        For i = 0 To res.performedChecks.Count - 1
            If res.checkResults(i) = CheckResultEnum.Ok Then
                checksGridView.Rows.Add(res.performedChecks(i), My.Resources.tick)
            ElseIf res.checkResults(i) = CheckResultEnum.FAULT Then
                checksGridView.Rows.Add(res.performedChecks(i) & ": " & res.errorMessage(res.performedChecks(i)), My.Resources.cross)
                checksGridView.Rows(checksGridView.Rows.Count - 1).Cells(1).Style.BackColor = Drawing.Color.PaleVioletRed
            Else
                ' Any result that is neither Ok nor FAULT gets the exclamation icon and a
                ' turquoise status cell.
                checksGridView.Rows.Add(res.performedChecks(i) & ": " & res.errorMessage(res.performedChecks(i)), My.Resources.exclamation)
                checksGridView.Rows(checksGridView.Rows.Count - 1).Cells(1).Style.BackColor = Drawing.Color.PaleTurquoise
            End If
        Next
        ' Warnings still count as ok; only a FAULT overall result clears the flag.
        _isOk = Not (res.isOkay = CheckResultEnum.FAULT)

        'Add Image matching cytoUsby version check
        If (datafile.MeasurementSettings.IIFCheck AndAlso datafile.IsBadImageMatchingCytoUsbVersion) Then
            checksGridView.Rows.Add("CytoClus detected (and attempted to fix) image matching problems! Please upgrade CytoUsb to the latest version 5.8.0.9 or greater.", My.Resources.cross)
            checksGridView.Rows(checksGridView.Rows.Count - 1).Cells(1).Style.BackColor = Drawing.Color.PaleVioletRed
            ' This row clears the flag even when every sensor check passed or only warned.
            _isOk = False
        End If
    End Sub
#End Region

#Region "public stuff"
    Public ReadOnly Property isOk As Boolean
        Get
            Return _isOk
        End Get
    End Property

    Public Event CellContentDoubleClick()

#End Region

#Region "private subs"

    ''' <summary>
    ''' Forwards the grid's double-click to the host without cell or row details.
    ''' </summary>
    Private Sub CellContentDoubleClick_handle() Handles checksGridView.CellContentDoubleClick
        RaiseEvent CellContentDoubleClick()
    End Sub

#End Region


End Class
