Namespace MeasurementSettings

    ''' <summary>
    ''' The selection that decided which particles were imaged: a CytoClus 3 workspace (xml). The
    ''' members working on a CytoClus 4 set come with the sets (SolraVik.Data.Analysis).
    ''' </summary>
    <Serializable()>
    Partial Public Class IIFParameters
        Public xml As DataSet
    End Class
End Namespace
