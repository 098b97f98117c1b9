' Wraps a HistMDI histogram window as a workspace MDI item and forwards workspace changes to its
' ctrlHistogram. The constructor builds the HistMDI from the work file and definition, and Viewer
' reaches the histogram through WinControl. Every set-related notification and _updateAll redraw
' with RePlot(True), while particle selection and set-name changes are ignored.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media.Imaging
Imports System.Windows.Controls
Imports System.Windows.Forms.Integration
Public Class HistMDIItem
    Inherits WorkspaceMDIItem

    Public Sub New(wf As WorkFile, def As SolraVik.PlotSettings.HistPlotDefinition)
        'first create your control
        MyBase.new(New HistMDI(wf, def), wf)
        ' -1 means unnumbered, and Text then omits the number.
        Me.ID = -1
    End Sub

    Public Overrides Sub DeInit()
        CType(WPFControl, HistMDI).DeInit()
        MyBase.DeInit()
    End Sub

    Public ReadOnly Property Viewer() As ctrlHistogram
        Get
            Return CType(Me.WinControl, ctrlHistogram)
        End Get
    End Property

#Region "Update functions"
    Public Sub rePlot()
        ' Unlike the notification handlers, this public redraw checks that the host is loaded, and
        ' it passes False to RePlot.
        If CType(WPFControl, HistMDI).IsLoaded Then
            Viewer.RePlot(False)
        End If
    End Sub

    Protected Overrides Sub _updateParticleSelected(src As UpdateOrigin)
    End Sub

    Protected Overrides Sub _updateSetsVisibleChanged()
        Viewer.RePlot(True)
    End Sub

    Protected Overrides Sub _updateSetsNameChanged()
    End Sub

    Protected Overrides Sub _updateSetsIndicesChanged()
        Viewer.RePlot(True)
    End Sub

    Protected Overrides Sub _updateSetsColorChange()
        Viewer.RePlot(True)
    End Sub

    Protected Overrides Sub _updateActiveSetChanged()
        Viewer.RePlot(True)
    End Sub

    Protected Overrides Sub _updateAll()
        Viewer.RePlot(True)
    End Sub
#End Region

    Protected Overrides ReadOnly Property WinControl() As System.Windows.Forms.UserControl
        Get
            ' After HistMDI.DeInit has cleared its viewer, this returns Nothing, and so does
            ' Viewer.
            Return CType(Me.WPFControl(), HistMDI).Viewer
        End Get
    End Property

    Private _ID As Integer
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            Me._ID = value
        End Set
    End Property

    Public Overrides ReadOnly Property Text() As String
        Get
            Dim s As String
            ' ID 2 gives "Histogram 2", and -1 gives "Histogram".
            If Me.ID >= 0 Then
                s = "Histogram " & Me.ID
            Else
                s = "Histogram"
            End If
            Return s
        End Get
    End Property

    Public Shared ReadOnly Property layoutSettings As HistogramGraphProps
        Get
            ' Shared across all histogram windows, since it returns the shared settings of
            ' ctrlHistogram.
            Return ctrlHistogram.mySettings
        End Get
    End Property

    Public Overrides ReadOnly Property IconSource As BitmapImage
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides Sub RemoveYourself(wf As WorkFile, fromController As Boolean)
        wf.RemoveMe(Me, fromController)
    End Sub


    ''' <summary>
    ''' No confirmation is asked, and closing is not cancelled here.
    ''' </summary>
    Public Overrides Sub handleClose(sender As Object, e As CancelEventArgs)

    End Sub

    Public Overrides Sub OnSizeChanged(sender As Object, e As SizeChangedEventArgs)
    End Sub
End Class
