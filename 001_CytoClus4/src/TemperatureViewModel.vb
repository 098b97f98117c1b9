Public Class TemperatureViewModel
    ''' <summary>
    ''' Created together with the view model and never replaced.
    ''' </summary>
    Private _dataModel As New TemperatureDataModel
    Public ReadOnly Property DataModel() As TemperatureDataModel
        Get
            Return _dataModel
        End Get
    End Property
End Class
