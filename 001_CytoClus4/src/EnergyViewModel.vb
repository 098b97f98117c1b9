''' <summary>
''' Holds one energy data model, created with the view model and exposed read-only.
''' </summary>
Public Class EnergyViewModel
    Private _dataModel As New EnergyDataModel
    Public ReadOnly Property DataModel() As EnergyDataModel
        Get
            Return _dataModel
        End Get
    End Property
End Class
