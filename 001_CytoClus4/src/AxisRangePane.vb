' Keeps four text boxes holding the x and y axis limits and raises newValues with all four parsed
' numbers whenever any box changes. Text set by the constructors or setValues goes through the
' same TextChanged path as typing, so listeners are told about those values too.
Option Strict On
Option Explicit On
Option Infer Off

Public Class AxisRangePane

    Event newValues(ByVal xmin As Double, ByVal xmax As Double, ByVal ymin As Double, ByVal ymax As Double)

    Public Sub New()
        InitializeComponent()
        tbXmin.Text = CStr(0.1)
        tbXmax.Text = "1000"
        tbYmin.Text = CStr(0.1)
        tbYmax.Text = "1000"
    End Sub

    Public Sub New(ByVal xmin As Double, ByVal xmax As Double, ByVal ymin As Double, ByVal ymax As Double)
        InitializeComponent()
        tbXmin.Text = CStr(xmin)
        tbXmax.Text = CStr(xmax)
        tbYmin.Text = CStr(ymin)
        tbYmax.Text = CStr(ymax)
    End Sub

    ''' <summary>
    ''' Each assignment raises TextChanged on its own, so listeners may get up to four events, the
    ''' earlier ones mixing new and old limits.
    ''' </summary>
    Public Sub setValues(ByVal xmin As Double, ByVal xmax As Double, ByVal ymin As Double, ByVal ymax As Double)
        tbXmin.Text = CStr(xmin)
        tbXmax.Text = CStr(xmax)
        tbYmin.Text = CStr(ymin)
        tbYmax.Text = CStr(ymax)
    End Sub

    Private Sub ValuesChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbXmin.TextChanged, tbXmax.TextChanged, tbYmin.TextChanged, tbYmax.TextChanged
        Try
            RaiseEvent newValues(Double.Parse(tbXmin.Text), Double.Parse(tbXmax.Text), Double.Parse(tbYmin.Text), Double.Parse(tbYmax.Text))
        Catch ex As FormatException
            ' If any box fails to parse, for example while it is empty mid-edit, no event is
            ' raised and only a beep is given.
            Beep()
        End Try
    End Sub
End Class
