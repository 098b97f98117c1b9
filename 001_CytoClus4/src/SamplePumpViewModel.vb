Public Class SamplePumpViewModel
    ''' <summary>
    ''' Created together with the view model and never replaced.
    ''' </summary>
    Private _dataModel As New SamplePumpDataModel
    Public ReadOnly Property DataModel() As SamplePumpDataModel
        Get
            Return _dataModel
        End Get
    End Property
End Class
