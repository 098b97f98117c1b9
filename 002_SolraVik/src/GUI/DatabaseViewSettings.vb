' Holds the stored layout of the database viewer. Per-column titles, widths, visible positions and
' visibility flags are kept as four parallel lists, alongside the visible-column names in display
' order, the group level descriptions and a machine-info flag. The constructor seeds these
' according to initMode. Every property carries user-scoped setting and display attributes, so the
' object can be kept as a user setting and shown by name and category. Version records which
' layout format an instance was created with.
Imports System.ComponentModel
Imports System.Configuration
Imports SolraVik.Serializing.Serializing
Imports System.Windows.Forms.ListView


Namespace GUI
<Serializable()>
Public Class DatabaseViewSettings
    ''' <summary>
    ''' These column names are used as keys; _ERROR and _ID are not among the default columns that
    ''' the constructor adds.
    ''' </summary>
    Public Const USER_REMARKS_COLUMN_NAME = "User remarks"
    Public Const ERROR_COLUMN_NAME = "_ERROR"
    Public Const ID_COLUMN_NAME = "_ID"
    Public Const OPENED_COLUMN_NAME = "Opened"

    Public Shared ReadOnly CURRENT_VERSION As VersionTrackableClass = New VersionTrackableClass(New DateTime(2016, 11, 30))
    ''' <summary>
    ''' Every new instance shares the single CURRENT_VERSION object, while a deserialized instance
    ''' carries the version that was stored with it.
    ''' </summary>
    Private _Version As VersionTrackableClass = CURRENT_VERSION
    Public ReadOnly Property Version() As VersionTrackableClass
        Get
            Return Me._Version
        End Get
    End Property

    Public Enum initMode
        db
        fileinfo
        empty
    End Enum
    ''' <summary>
    ''' In db mode, nine columns are filled in index order, all visible, with visible positions 0 to
    ''' 8 matching their indices, plus one group level, but visibleColumns is left empty. fileinfo
    ''' mode only names five visible columns, and empty mode leaves every list empty.
    ''' </summary>
    Public Sub New(ByVal mode As initMode)
        Me._visCols = New List(Of String)
        If mode = initMode.db Then
            'Column should be added as tuple, in order for groups to work properly
            Me._groupLevelDescriptions.Add("Folder")
            addDefaultColumn(OPENED_COLUMN_NAME, 30, True, 0)
            addDefaultColumn("File name", 150, True, 1)
            addDefaultColumn("Start", 125, True, 2)
            addDefaultColumn("File size", 100, True, 3)
            addDefaultColumn("Folder", 125, True, 4)
            addDefaultColumn("Concentration", 100, True, 5)
            addDefaultColumn("Particles", 125, True, 6)
            addDefaultColumn("Pictures", 125, True, 7)
            addDefaultColumn(USER_REMARKS_COLUMN_NAME, 125, True, 8)

        ElseIf mode = initMode.fileinfo Then
            Me._visCols.Add("Start")
            Me._visCols.Add("Concentration")
            Me._visCols.Add("Particles")
            Me._visCols.Add("Pictures")
            Me._visCols.Add(USER_REMARKS_COLUMN_NAME)
        End If

    End Sub


    ''' <summary>
    ''' Appends to all four column lists together so that index i describes the same column in each.
    ''' Any other code that adds or removes columns must keep the four lists the same length.
    ''' </summary>
    Private Sub addDefaultColumn(ByVal title As String, ByVal width As Integer, ByVal visible As Boolean, ByVal visiblePosition As Integer)
        Me._columnTitles.Add(title)
        Me._columnVisibles.Add(visible)
        Me._columnVisiblePositions.Add(visiblePosition)
        Me._columnWidths.Add(width)
    End Sub

    ''' <summary>
    ''' The field starts False; the "True" default applies only when the value is loaded through the
    ''' settings system, not for instances built with New.
    ''' </summary>
    Private _showMachineInf As Boolean
    <Category("Database viewer settings"), DisplayName("Show machine info"),
    UserScopedSettingAttribute(), DefaultSettingValue("True")> _
    Public Property showMachineInfo As Boolean
        Get
            Return _showMachineInf
        End Get
        Set(ByVal v As Boolean)
            _showMachineInf = v
        End Set
    End Property

    ''' <summary>
    ''' Initialised in the constructor rather than here, so it is a new empty list in every mode
    ''' before any names are added.
    ''' </summary>
    Private _visCols As List(Of String)    'Visible columnheaders (in visible order!)
    <Category("Database viewer settings"), DisplayName("Visible columns"),
    UserScopedSettingAttribute()>
    Public Property visibleColumns As List(Of String)
        Get
            Return _visCols
        End Get
        Set(ByVal value As List(Of String))
            _visCols = value
        End Set
    End Property

    ''' <summary>
    ''' Initialised at declaration, so it exists in every mode but stays empty unless the mode is
    ''' db.
    ''' </summary>
    Private _groupLevelDescriptions As New List(Of String)
    <Category("Database viewer settings"), DisplayName("Group level descriptions"),
     UserScopedSettingAttribute()>
    Public Property GroupLevelDescriptions As List(Of String)
        Get
            Return _groupLevelDescriptions
        End Get
        Set(ByVal value As List(Of String))
            _groupLevelDescriptions = value
        End Set
    End Property

    Private _columnTitles As New List(Of String)
    <Category("Database viewer settings"), DisplayName("Column titles"),
     UserScopedSettingAttribute()>
    Public Property ColumnTitles As List(Of String)
        Get
            Return _columnTitles
        End Get
        Set(ByVal value As List(Of String))
            _columnTitles = value
        End Set
    End Property


    Private _columnWidths As New List(Of Integer)
    <Category("Database viewer settings"), DisplayName("Column widths"),
     UserScopedSettingAttribute()>
    Public Property ColumnWidths As List(Of Integer)
        Get
            Return _columnWidths
        End Get
        Set(ByVal value As List(Of Integer))
            _columnWidths = value
        End Set
    End Property


    Private _columnVisiblePositions As New List(Of Integer)
    <Category("Database viewer settings"), DisplayName("Column visible positions"),
     UserScopedSettingAttribute()>
    Public Property ColumnVisiblePositions As List(Of Integer)
        Get
            Return _columnVisiblePositions
        End Get
        Set(ByVal value As List(Of Integer))
            _columnVisiblePositions = value
        End Set
    End Property

    Private _columnVisibles As New List(Of Boolean)
    <Category("Database viewer settings"), DisplayName("Column visible positions"),
     UserScopedSettingAttribute()>
    Public Property ColumnVisibles As List(Of Boolean)
        Get
            Return _columnVisibles
        End Get
        Set(ByVal value As List(Of Boolean))
            _columnVisibles = value
        End Set
    End Property

End Class
End Namespace
