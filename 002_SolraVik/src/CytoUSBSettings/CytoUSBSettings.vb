Namespace CytoUSBSettings

    Public Enum iifFileSyncMode
        None
    End Enum

    ''' <summary>
    ''' Settings of the instrument's USB/DSP program that the presets set: the PMT level presets and two
    ''' power sensors to ignore. Held only; there is no device here.
    ''' </summary>
    <Serializable>
    Public Class CytoUSBSettings
        Public PMTLevelPresetLow, PMTLevelPresetMid, PMTLevelPresetHigh As Byte()
        Public DisableLaser2PowerSensor, DisableSparePowerSensor As Boolean

        Public Sub setPMTLevelPresets(low As Byte(), mid As Byte(), high As Byte())
            PMTLevelPresetLow = low
            PMTLevelPresetMid = mid
            PMTLevelPresetHigh = high
        End Sub
    End Class

End Namespace
