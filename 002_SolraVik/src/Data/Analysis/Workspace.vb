Imports SolraVik.PlotSettings
Imports SolraVik.Serializing

Namespace Data.Analysis

    ''' <summary>
    ''' The attribute lets the whole workspace be written by the binary file save, except the field
    ''' marked NonSerialized below, which is why loading must reattach the data file.
    ''' </summary>
    <Serializable()>
    Public Class Workspace
        Public Version As New Serializing.VersionTrackableClass(New Date(2014, 1, 13))

        Public Sets As New SetsList
        Public HistogramPlots As New List(Of SolraVik.PlotSettings.HistPlotDefinition)
        Public Dotplots As New List(Of SolraVik.PlotSettings.DotPlotDefinition)
        Public PulsePlotIsOpen As Boolean
        Public IIFViewerIsOpen As Boolean
        Public visualisationMode As CytoSettings.ChannelAccessMode

        <NonSerialized>
        Private _datafile As DataFileWrapper
        Public MarkedParts As New List(Of Integer)

        Public OriginalMachine As String
        Public OriginalFilePath As String
        Public LastSavedAs As String

        Private _Changed As Boolean

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal datafile As DataFileWrapper)
            MyBase.New()
            Me.visualisationMode = datafile.CytoSettings.getChannelVisualisationMode
            setDatafile(datafile)
        End Sub
        ''' <summary>
        ''' The lists are assigned by reference, so this workspace and other share the same plot and
        ''' marked-part lists. visualisationMode comes from the new datafile through Me.New, not
        ''' from other.
        ''' </summary>
        Public Sub New(ByVal other As Workspace, ByVal datafile As DataFileWrapper)

            Me.New(datafile)
            Me.Version = other.Version
            Me.Sets = other.Sets
            Me.HistogramPlots = other.HistogramPlots
            Me.Dotplots = other.Dotplots
            Me.PulsePlotIsOpen = other.PulsePlotIsOpen
            Me.MarkedParts = other.MarkedParts
            Me.OriginalMachine = other.OriginalMachine
            Me.OriginalFilePath = other.OriginalFilePath
            ' This is needed a second time because Sets was replaced after Me.New ran. Without it,
            ' the copied sets would keep the old data file.
            setDatafile(datafile)
        End Sub

        Public Sub Save(ByVal filename As String)
            Save(Me, filename)
        End Sub
        ''' <summary>
        ''' The extension picks the reader. ".xml" in any case goes to CC3WorkspaceReader. Otherwise
        ''' the file is deserialized, and anything else throws.
        ''' </summary>
        Public Shared Function Load(filename As String, datafile As DataFileWrapper) As Workspace

            Dim info As IO.FileInfo = New IO.FileInfo(filename)
            Dim workspace As Workspace = Nothing
            If String.Equals(info.Extension, ".xml", StringComparison.OrdinalIgnoreCase) Then
                Dim cc3Reader As CC3WorkspaceReader = New CC3WorkspaceReader(filename, datafile)
                workspace = cc3Reader.Workspace
            ElseIf info.Extension = ".cws" Or info.Name.StartsWith("autoresume") And info.Extension = "" Then
                workspace = CType(loadFromFile(filename), Workspace)
            Else
                Throw New Exception("Unsupported workspace file type: " & info.Name)
            End If

            ' update workspace to this datafile
            workspace.setDatafile(datafile)
            Return workspace
        End Function
        ''' <summary>
        ''' for IIF viewer
        ''' </summary>
        Public Shared Function LoadIIFParameters(datafile As DataFileWrapper) As Workspace
            Dim workspace As Workspace = Nothing
            ' Smartgrid files are rejected before any parameters are read.
            If datafile.MeasurementSettings.IIFuseSmartGrid Then
                Throw New Exception("The datafile contains no set definition but was made using smartgrid.")
            End If

            ' Stored CC3 XML takes precedence. The single cc4set is used only when that XML is
            ' Nothing.
            If (Not IsNothing(datafile.MeasurementSettings.IIFParameters.xml)) Then
                ' we got a CC3 workspace definition
                Dim cc3Reader As CC3WorkspaceReader = New CC3WorkspaceReader(datafile)
                workspace = cc3Reader.Workspace
                workspace.setDatafile(datafile)
            Else
                ' we got a set definition
                workspace = New Workspace(datafile)
                workspace.Sets.Add(datafile.MeasurementSettings.IIFParameters.cc4set)
            End If
            Return workspace
        End Function
        ''' <summary>
        ''' Only sets present at the time of the call get df, so call this again after Sets is
        ''' replaced.
        ''' </summary>
        Private Sub setDatafile(df As DataFileWrapper)
            Me._datafile = df
            For i = 0 To Me.Sets.Count - 1
                Me.Sets(i).datafile = df ' update the datafileWrapper in the set and the parent workspace
            Next
        End Sub
        ''' <summary>
        ''' The instance Save forwards here, so both overloads write through SaveToFile.
        ''' </summary>
        Public Shared Sub Save(ws As Workspace, filename As String)
            SaveToFile(filename, ws)
        End Sub



        ''' <summary>
        ''' This is a plain flag. Setting it triggers nothing else in this class.
        ''' </summary>
        Public Property Changed As Boolean
            Get
                Return _Changed
            End Get
            Set(value As Boolean)
                _Changed = value
            End Set
        End Property
    End Class

End Namespace
