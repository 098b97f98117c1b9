' Holds user-scoped image export settings through ApplicationSettingsBase. Each property reads and
' writes the base indexer under its own name, and its DefaultSettingValue is used until the user
' saves a value. The defaults are width 10, height 8, 300 DPI, the label font below, and
' UseDefault set to True. fontToFontSpec turns a stored font into a ZedGraph FontSpec for labels.
Imports System.ComponentModel
Imports System.Configuration

Public Class imageExportPrefs
    Inherits System.Configuration.ApplicationSettingsBase
    ''' <summary>
    ''' The settings system converts this string into a Drawing.Font when no saved LabelFont exists.
    ''' </summary>
    Private Const defaultFontName As String = "Microsoft Sans Serif, 11pt"
    <Category("Image export settings"), DisplayName("Width"), UserScopedSetting()>
    <Global.System.Configuration.DefaultSettingValueAttribute("10")>
    Public Property ImageWidth() As Single
        Get
            ' The indexer returns Object, so the value is cast back; the key string must match the
            ' property name exactly.
            Return CType(Me("ImageWidth"), Single)
        End Get
        Set(value As Single)
            Me("ImageWidth") = value
        End Set
    End Property

    <Category("Image export settings"), DisplayName("Height"), UserScopedSetting()>
    <Global.System.Configuration.DefaultSettingValueAttribute("8")>
    Public Property ImageHeight() As Single
        Get
            Return CType(Me("ImageHeight"), Single)
        End Get
        Set(value As Single)
            Me("ImageHeight") = value
        End Set
    End Property

    <Category("Image export settings"), DisplayName("DPI"), UserScopedSetting()>
    <Global.System.Configuration.DefaultSettingValueAttribute("300")>
    Public Property ImageDPI As Integer
        Get
            Return CType(Me("ImageDPI"), Integer)
        End Get
        Set(value As Integer)
            Me("ImageDPI") = value
        End Set
    End Property

    <Category("Image export settings"), DisplayName("Minimum font size"), UserScopedSetting()>
    <Global.System.Configuration.DefaultSettingValueAttribute(defaultFontName)>
    Public Property LabelFont() As Drawing.Font
        Get
            Return CType(Me("LabelFont"), Drawing.Font)
        End Get
        Set(value As Drawing.Font)
            Me("LabelFont") = value
        End Set
    End Property

    Public Function fontToFontSpec(f As Drawing.Font) As ZedGraph.FontSpec
        ' Only the family name, the size in points and the bold, italic and underline flags carry
        ' over, and the colour is fixed to black.
        Dim fs As New ZedGraph.FontSpec(f.FontFamily.Name, f.SizeInPoints, Drawing.Color.Black, f.Bold, f.Italic, f.Underline)
        ' Turns off the border so labels are drawn without a frame.
        fs.Border.IsVisible = False
        Return fs
    End Function

    <Category("Image export settings"), DisplayName("Use default settings"), UserScopedSetting()>
    <Global.System.Configuration.DefaultSettingValueAttribute("True")>
    Public Property UseDefault As Boolean
        Get
            ' Stored as a flag, with a default of True.
            Return CType(Me("UseDefault"), Boolean)
        End Get
        Set(value As Boolean)
            Me("UseDefault") = value
        End Set
    End Property
End Class
