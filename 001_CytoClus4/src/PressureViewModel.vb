Public Class PressureViewModel
    ''' <summary>
    ''' Created together with the view model and never replaced.
    ''' </summary>
    Private _dataModel As New PressureDataModel
    Public ReadOnly Property DataModel() As PressureDataModel
        Get
            Return _dataModel
        End Get
    End Property
End Class
