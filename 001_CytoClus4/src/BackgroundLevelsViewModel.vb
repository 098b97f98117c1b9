''' <summary>
''' Exposes one background-levels data model, created with the view model and never replaced.
''' </summary>
Public Class BackgroundLevelsViewModel
    Private _dataModel As New BackgroundLevelsDataModel
    Public ReadOnly Property DataModel() As BackgroundLevelsDataModel
        Get
            Return _dataModel
        End Get
    End Property
End Class
