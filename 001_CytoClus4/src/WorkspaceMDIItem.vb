' Abstract base for a workspace window that wraps a WPF UserControl and keeps a reference to its
' WorkFile. The constructor subscribes to the control's Loaded and SizeChanged events; Close
' removes both handlers and detaches the item from the WorkFile unless handleClose cancels. Change
' notifications go through the public update methods, which forward to the matching protected
' override only while the control is loaded; otherwise they set a flag, so that the next Loaded
' event, or the next notification once loaded, runs one full _updateAll instead.
Imports System.ComponentModel
Imports System.Windows.Forms.UserControl
Public MustInherit Class WorkspaceMDIItem
    Protected _workspaceFile As WorkFile
    Protected _WPFControl As System.Windows.Controls.UserControl
    ''' <summary>
    ''' Set to True when a close is cancelled; nothing in this class resets it.
    ''' </summary>
    Public cancelHide As Boolean

    Public MustOverride ReadOnly Property IconSource As System.Windows.Media.Imaging.BitmapImage
    Protected MustOverride ReadOnly Property WinControl As System.Windows.Forms.UserControl
    Public MustOverride Sub handleClose(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
    Public MustOverride Sub OnSizeChanged(sender As Object, e As System.Windows.SizeChangedEventArgs)
    Public MustOverride ReadOnly Property Text As String
    Public Sub New(ByVal c As System.Windows.Controls.UserControl, ByVal workspaceFile As WorkFile)
        _WPFControl = c
        AddHandler _WPFControl.Loaded, AddressOf OnLoaded
        AddHandler _WPFControl.SizeChanged, AddressOf OnSizeChanged
        _workspaceFile = workspaceFile
    End Sub
    Public ReadOnly Property WPFControl As System.Windows.Controls.UserControl
        Get
            Return _WPFControl
        End Get
    End Property
    ''' <summary>
    ''' Clears both references, which Close and every update method dereference, so it belongs after
    ''' the item has been closed.
    ''' </summary>
    Public Overridable Sub DeInit()
        _WPFControl = Nothing
        _workspaceFile = Nothing
    End Sub
    ''' <summary>
    ''' Handlers are detached only when the close goes ahead, so an item that stays open keeps
    ''' them. handleClose can set e.Cancel to keep the item. A Nothing e counts as not cancelled.
    ''' </summary>
    Public Sub Close(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' handleClose runs before the decision so that an override can keep the item open through
        ' e.Cancel; from the parameterless Close, e arrives as Nothing.
        handleClose(sender, e)
        If e Is Nothing OrElse Not e.Cancel Then
            RemoveHandler _WPFControl.Loaded, AddressOf OnLoaded
            RemoveHandler _WPFControl.SizeChanged, AddressOf OnSizeChanged
            _workspaceFile.RemoveMDIItems(Me)
        Else
            cancelHide = True
        End If
    End Sub
    Private Sub OnLoaded(sender As Object, e As System.Windows.RoutedEventArgs)
        updateIfRequired()
    End Sub
    Public Sub Close()
        ' Because e is Nothing, no handler can cancel this close, and it always goes ahead once
        ' handleClose returns.
        Me.Close(Nothing, Nothing)
    End Sub
    Public Event CloseMeEvent(sender As WorkspaceMDIItem)
    Public Sub CloseMe()
        ' Only raises CloseMeEvent; the item stays open until a listener acts on it.
        RaiseEvent CloseMeEvent(Me)
    End Sub
    ''' <summary>
    ''' Starts True so that the first Loaded event performs a full update even if no notification
    ''' arrived before loading.
    ''' </summary>
    Private _updateFullRequired As Boolean = True
    Public Sub updateIfRequired()
        If _updateFullRequired Then
            updateAll()
        End If
    End Sub
    Public Sub updateAll()
        ' While the control is not loaded, only the flag is set; OnLoaded later calls
        ' updateIfRequired, which comes back here once the control is loaded.
        If WPFControl.IsLoaded Then
            _updateFullRequired = False
            _updateAll()
        Else
            _updateFullRequired = True
        End If
    End Sub
    Protected MustOverride Sub _updateAll()
    Protected MustOverride Sub _updateParticleSelected(ByVal src As UpdateOrigin)
    Protected MustOverride Sub _updateSetsVisibleChanged()
    Protected MustOverride Sub _updateSetsNameChanged()
    Protected MustOverride Sub _updateSetsIndicesChanged()
    Protected MustOverride Sub _updateSetsColorChange()
    Protected MustOverride Sub _updateActiveSetChanged()

    Public Sub updateParticleSelected(ByVal src As UpdateOrigin)
        If WPFControl.IsLoaded Then
            ' Pattern shared by every update method: a pending flag means earlier changes were
            ' skipped, so a full updateAll replaces the incremental step. For example, a name
            ' change that arrives while the control is unloaded, followed by a color change after
            ' loading, yields one full update.
            If _updateFullRequired Then
                updateAll()
            Else
                _updateParticleSelected(src)
            End If
        Else
            _updateFullRequired = True
        End If
    End Sub
    Public Sub updateSetsVisibleChanged()
        If WPFControl.IsLoaded Then
            If _updateFullRequired Then
                updateAll()
            Else
                _updateSetsVisibleChanged()
            End If

        Else
            _updateFullRequired = True
        End If
    End Sub
    Public Sub updateSetsNameChanged()
        If WPFControl.IsLoaded Then
            If _updateFullRequired Then
                updateAll()
            Else
                _updateSetsNameChanged()
            End If
        Else
            _updateFullRequired = True
        End If

    End Sub
    Public Sub updateSetsIndicesChanged()
        If WPFControl.IsLoaded Then
            If _updateFullRequired Then
                updateAll()
            Else
                _updateSetsIndicesChanged()
            End If
        Else
            _updateFullRequired = True
        End If

    End Sub
    Public Sub updateSetsColorChange()
        If WPFControl.IsLoaded Then
            If _updateFullRequired Then
                updateAll()
            Else
                _updateSetsColorChange()
            End If
        Else
            _updateFullRequired = True
        End If

    End Sub
    Public Sub updateActiveSetChanged()
        If WPFControl.IsLoaded Then
            If _updateFullRequired Then
                updateAll()
            Else
                _updateActiveSetChanged()
            End If
        Else
            _updateFullRequired = True
        End If

    End Sub
    Public MustOverride Sub RemoveYourself(wf As WorkFile, fromController As Boolean)

End Class
