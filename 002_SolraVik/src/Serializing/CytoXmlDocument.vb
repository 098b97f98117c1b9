Namespace Serializing
''' <summary>
''' An XmlDocument that also carries a settings object and a sets list; both are held by reference
''' and can be replaced at any time through the properties below.
''' </summary>
Public Class CytoXmlDocument
    Inherits Xml.XmlDocument

    Private _cytoSettings As SolraVik.CytoSettings.SolraVikSetting
    ''' <summary>
    ''' The constructor does not set this, so it stays Nothing until SetList is assigned.
    ''' </summary>
    Private _setList As SolraVik.Data.Analysis.SetsList

    Public Sub New(cytoSettings As SolraVik.CytoSettings.SolraVikSetting)
        _cytoSettings = cytoSettings
    End Sub

    Public Property CytoSettings() As SolraVik.CytoSettings.SolraVikSetting
        Get
            Return _cytoSettings
        End Get
        Set(value As SolraVik.CytoSettings.SolraVikSetting)
            _cytoSettings = value
        End Set
    End Property

    Public Property SetList As SolraVik.Data.Analysis.SetsList
        Get
            Return _setList
        End Get
        Set(value As Data.Analysis.SetsList)
            _setList = value
        End Set
    End Property

End Class
End Namespace
