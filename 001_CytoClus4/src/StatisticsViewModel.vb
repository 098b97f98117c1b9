Public Class StatisticsViewModel
    ''' <summary>
    ''' Created together with the view model and never replaced.
    ''' </summary>
    Private _dataModel As New StatisticsDataModel
    Public ReadOnly Property DataModel() As StatisticsDataModel
        Get
            Return _dataModel
        End Get
    End Property
End Class
