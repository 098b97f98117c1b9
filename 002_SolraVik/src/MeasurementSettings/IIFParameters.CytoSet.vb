Imports SolraVik.CytoSettings
Imports SolraVik.Data.Analysis

Namespace MeasurementSettings

    Partial Public Class IIFParameters
        ''' <summary>The set whose particles are imaged (when no CytoClus 3 workspace is given).</summary>
        Public cc4set As CytoSet

        Public Sub New()
        End Sub

        ''' <summary>A target from a set of gates: only gates can tell the instrument which particles to image.</summary>
        Public Sub New(cytoSettings As SolraVikSetting, s As CytoSet)
            Dim g = TryCast(s, gateBasedSet)
            If g Is Nothing OrElse g.allGates.Count = 0 Then Throw New InvalidIIFParametersException("Only a set made of gates can be an IIF target.")
            cc4set = g.Clone()
        End Sub

        Public Sub saveToFile(path As String)
            Serializing.SaveToFile(path, Me)
        End Sub
    End Class
End Namespace
