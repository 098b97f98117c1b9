''' <summary>
''' Holds one concentration data model, created with the view model and exposed read-only.
''' </summary>
Public Class ConcentrationViewModel
    Private _dataModel As New ConcentrationDataModel
    Public ReadOnly Property DataModel() As ConcentrationDataModel
        Get
            Return _dataModel
        End Get
    End Property
End Class
