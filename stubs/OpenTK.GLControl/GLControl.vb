' Stand-in for OpenTK.GLControl (package OpenTK.GLControl, not served), written from its caller
' Plot3d's ScatterPlot3D: a UserControl that holds an OpenGL context on its own window, made with
' OpenTK 2.0's GraphicsContext (WGL on Windows, GLX under Mono's X11 WinForms). Where no context can
' be made it logs the failure and gives the GL bindings do-nothing entry points, so the plot's GL
' calls run and draw nothing.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports OpenTK.Graphics
Imports OpenTK.Platform

Namespace OpenTK

    Public Class GLControl
        Inherits UserControl

        Private _context As IGraphicsContext
        Private _window As IWindowInfo
        Private _vsync As Boolean

        Private Delegate Sub NoOp()
        Private Shared ReadOnly _noOp As NoOp = Sub()
                                                End Sub
        Private Shared ReadOnly _noOpEntry As IntPtr = Marshal.GetFunctionPointerForDelegate(_noOp)

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
        End Sub

        Public Property VSync As Boolean
            Get
                Return _vsync
            End Get
            Set(value As Boolean)
                _vsync = value
                If _window IsNot Nothing Then MakeCurrent() : _context.SwapInterval = If(value, 1, 0)
            End Set
        End Property

        Public Sub MakeCurrent()
            If _context Is Nothing Then CreateHandle()
            If _window IsNot Nothing Then _context.MakeCurrent(_window)
        End Sub

        Public Sub SwapBuffers()
            If _window IsNot Nothing Then _context.SwapBuffers()
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            Try
                _window = If(Configuration.RunningOnWindows, Utilities.CreateWindowsWindowInfo(Handle), X11WindowInfo())
                _context = New GraphicsContext(GraphicsMode.Default, _window)
                _context.MakeCurrent(_window)
                _context.LoadAll()
                _context.SwapInterval = If(_vsync, 1, 0)
            Catch ex As Exception
                Trace.TraceError("GLControl: no OpenGL context on this machine, the control draws nothing. " & ex.Message)
                _window = Nothing
                Dim none As New ContextHandle(New IntPtr(1))
                _context = New GraphicsContext(none, Function(name) _noOpEntry, Function() none)
                _context.LoadAll()
            End Try
            SetStyle(ControlStyles.Opaque, _window IsNot Nothing) ' GL draws the whole area
            MyBase.OnHandleCreated(e)
        End Sub

        Protected Overrides Sub OnHandleDestroyed(e As EventArgs)
            If _context IsNot Nothing Then _context.Dispose()
            _context = Nothing
            _window = Nothing
            MyBase.OnHandleDestroyed(e)
        End Sub

        ''' <summary>Mono's X11 WinForms keeps its display connection in XplatUIX11; the context goes on this control's X window.</summary>
        Private Function X11WindowInfo() As IWindowInfo
            Dim x11 = Type.GetType("System.Windows.Forms.XplatUIX11, System.Windows.Forms", True)
            Dim field = Function(name As String) x11.GetField(name, BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
            Return Utilities.CreateX11WindowInfo(field("DisplayHandle"), field("ScreenNo"), Handle, field("RootWindow"), IntPtr.Zero)
        End Function
    End Class

End Namespace
