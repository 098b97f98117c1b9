' Holds the I2C address, pin and expander type of one IO pin, and converts it to and from a
' comma-separated storage string.
Namespace CytoSettings

    ''' <summary>
    ''' Config config for Ios
    ''' </summary>
    <Serializable()> Public Structure IoPinCfg
        Public I2cAddres As Byte
        Public IoPin As Byte
        Public Expander As IoExpanderType

        Public Function AsStorageString() As String
            Return $"{I2cAddres},{IoPin},{CByte(Expander)}"
        End Function

        Public Shared Function FromStorageString(storage As String) As IoPinCfg
            ' Expects the three fields in AsStorageString order, e.g. "32,5,1"; fewer parts, or
            ' values outside 0 to 255, make parsing throw.
            Dim parts = storage.Split(","c)
            Return New IoPinCfg() With {
                .I2cAddres = Byte.Parse(parts(0)),
                .IoPin = Byte.Parse(parts(1)),
                .Expander = CType(Byte.Parse(parts(2)), IoExpanderType)
            }
        End Function
    End Structure
End Namespace
