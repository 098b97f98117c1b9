''' <summary>
''' ZedGraphControl with the two members the plots use that ZedGraph 5.2.1 lacks: an event raised after
''' each paint, so a gate being drawn can be painted over the graph, and a cursor that stays in force
''' over the one ZedGraph picks while the mouse moves.
''' </summary>
Public Class ZedGraphControlEx
    Inherits ZedGraph.ZedGraphControl

    Public Event AfterPaintEvent(e As PaintEventArgs)

    Private _customCursor As Cursor = Cursors.Default

    Public Property CustomCursor As Cursor
        Get
            Return _customCursor
        End Get
        Set(value As Cursor)
            _customCursor = value
            Cursor = value
        End Set
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        RaiseEvent AfterPaintEvent(e)
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Cursor = _customCursor
    End Sub

End Class
