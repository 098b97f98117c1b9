' Produces particle data and block byte arrays from two sources. An instance wraps a recorded data
' file and draws random recorded particles from it. The shared methods instead synthesize
' particles shaped as a half-sine, a raised-cosine hump or a full 16-bit ramp. The Fj generators
' first build 16-bit samples, then pass each sample through the channel's LogConversion helper to
' get one byte capped at 251. Both block builders keep appending particles until they hold at
' least 100 bytes more than the block size times the channel count; cutBlock then copies one
' block-sized window starting at a random offset from 0 to 99.
Imports SolraVik.CytoSettings
Imports SolraVik.MeasurementSettings
Imports SolraVik.Data
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.Data.ParticleHandling.Channel

Namespace Data
Public Class Generator
    Dim _file As String
    Private Shared _log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    Private _dfe As DataFileWrapper
    ''' <summary>
    ''' Seeded from the millisecond part of the current time, a value from 0 to 999; it drives only
    ''' the recorded-particle draws, while the shared methods use the global Rnd generator.
    ''' </summary>
    Private r As New Random(Now.Millisecond)

    Public Sub New(ByVal file As String)
        _dfe = New DataFileWrapper(file, True)
    End Sub

    Public Function getRandomParticle() As Byte()
        ' The Double index is rounded to an Integer, so for Length 10 it spans 0 to 9, but 0 and 9
        ' each come up about half as often as the others; an empty particle array makes the lookup
        ' throw.
        Return _dfe.SplittedParticles(r.NextDouble * (_dfe.SplittedParticles.Length - 1)).getMultiPlexedByteData
    End Function

    Public Function getRandomBlock(ByVal cytosettings As SolraVikSetting, ByVal measurement As Measurement) As Tuple(Of Byte(), Particle())
        ' Only the channel counts are compared, because the block size and byte count below are
        ' derived from the file's channel count, not from the passed settings.
        If _dfe.CytoSettings.channels.Length <> cytosettings.channels.Length Then Throw New Exception("Wrong nChannels in cytosettings")
        Dim blocksize As Integer = measurement.getMemorySize
        Dim bytelist As New List(Of Byte)
        Dim particlelist As New List(Of Particle)
        ' The 100-byte margin covers cutBlock's start offset, which can be up to 99. With
        ' blocksize 1000 and 4 channels, drawing continues until at least 4100 bytes are held, so
        ' a 4000-byte window starting at 99 still fits.
        While (bytelist.Count < (blocksize * _dfe.CytoSettings.channels.Length + 100))
            Dim newParticle As Particle = _dfe.SplittedParticles(r.NextDouble * (_dfe.SplittedParticles.Length - 1))
            particlelist.Add(newParticle)
            bytelist.AddRange(newParticle.getMultiPlexedByteData)
        End While

        ' The particle array holds every particle drawn, including ones that fall partly or wholly
        ' outside the cut window.
        Dim newblock As Byte() = cutBlock(bytelist, blocksize, _dfe.CytoSettings.channels.Length)
        Return New Tuple(Of Byte(), Particle())(newblock, particlelist.ToArray)
    End Function

    Public Shared Function generateSawToothParticleFj(ByVal cytosettings As SolraVikSetting, ByVal measurement As Measurement) As Particle

        ' Samples 2 to 65536 hold the ramp 0 to 65534, and the two samples at each end stay 0,
        ' giving 65539 samples framed by zeros.
        Dim plength As Integer = 65535
        Dim data16bit As UInt16() = New UInt16(plength + 3) {}
        For i As Integer = 2 To plength + 1
            data16bit(i) = i - 2
        Next

        Dim _channels(cytosettings.channels.Length - 1) As ChannelData_Hardware

        For c As Integer = 0 To _channels.Length - 1

            ' The conversion is chosen per channel index, so the same ramp can become different
            ' byte curves on different channels.
            Dim _logscale As LogConversion = measurement.ChannelDataConversion(c)
            Dim bd As Byte() = New Byte(plength + 3) {}

            For i As Integer = 0 To plength + 3
                Select Case _logscale
                    Case LogConversion.OriginalLog
                        bd(i) = OriginalLogConversion(data16bit(i))
                    Case LogConversion.Decade16_3bLog
                        bd(i) = Decade163bLogConversion(data16bit(i))
                    Case LogConversion.Linear8Bit_low
                        bd(i) = Convert8BitLinear_Shift(data16bit(i), 0)
                    Case LogConversion.Linear8Bit_shifted_1
                        bd(i) = Convert8BitLinear_Shift(data16bit(i), 1)
                    Case LogConversion.Linear8Bit_shifted_2
                        bd(i) = Convert8BitLinear_Shift(data16bit(i), 2)
                    Case LogConversion.Linear8Bit_shifted_3
                        bd(i) = Convert8BitLinear_Shift(data16bit(i), 3)
                    Case LogConversion.Linear8Bit_shifted_4
                        bd(i) = Convert8BitLinear_Shift(data16bit(i), 4)
                    Case LogConversion.Linear8Bit_shifted_5
                        bd(i) = Convert8BitLinear_Shift(data16bit(i), 5)
                    Case LogConversion.Linear8Bit_shifted_6
                        bd(i) = Convert8BitLinear_Shift(data16bit(i), 6)
                    Case LogConversion.Linear8Bit_shifted_7
                        bd(i) = Convert8BitLinear_Shift(data16bit(i), 7)
                    Case LogConversion.Linear8Bit_high
                        ' A shift of 8 keeps only the upper byte of the 16-bit sample.
                        bd(i) = Convert8BitLinear_Shift(data16bit(i), 8)
                    Case Else
                        ' Any conversion without a case here aborts the whole particle, not just
                        ' that channel.
                        Throw New Exception(String.Format("Unsupported channel conversion: '{0}'", _logscale))
                End Select
            Next

            _channels(c) = New ChannelData_Hardware(_logscale, bd, cytosettings.channels(c), cytosettings, 0)
        Next
        Return New Particle(_channels, 0, cytosettings, measurement)
    End Function

    Public Shared Function generateParticleFj(ByVal plength As Integer, ByVal pheight As Integer, ByVal cytosettings As SolraVikSetting, ByVal measurement As Measurement) As Particle
        Dim data16bit As UInt16() = New UInt16(plength - 1) {}
        For i As Integer = 0 To plength - 1
            Dim value As Double
            ' This is a raised cosine running from 0 up to 8 times pheight at the middle sample
            ' and back; with plength 10 and pheight 100, sample 0 is 0 and sample 5 is 800.
            value = (1 + Math.Sin(-Math.PI / 2 + 2 * Math.PI / plength * (i))) * 1 / 2 * pheight * 8
            ' The rounded Double is narrowed to UInt16, so a pheight above 8191 pushes the peak
            ' past 65535 and the conversion throws.
            data16bit(i) = Math.Round(value, 0, MidpointRounding.AwayFromZero)
        Next

        Dim _channels(cytosettings.channels.Length - 1) As ChannelData_Hardware

        For c As Integer = 0 To _channels.Length - 1

            Dim _logscale As LogConversion = measurement.ChannelDataConversion(c)
            Dim bd As Byte() = New Byte(plength - 1) {}

            For i As Integer = 0 To plength - 1
                Select Case _logscale
                    Case LogConversion.OriginalLog
                        bd(i) = OriginalLogConversion(data16bit(i))
                    Case LogConversion.Decade16_3bLog
                        bd(i) = Decade163bLogConversion(data16bit(i))
                    Case LogConversion.Linear8Bit_low
                        bd(i) = Convert8BitLinear_Shift(data16bit(i), 0)
                    Case LogConversion.Linear8Bit_shifted_1
                        bd(i) = Convert8BitLinear_Shift(data16bit(i), 1)
                    Case LogConversion.Linear8Bit_shifted_2
                        bd(i) = Convert8BitLinear_Shift(data16bit(i), 2)
                    Case LogConversion.Linear8Bit_shifted_3
                        bd(i) = Convert8BitLinear_Shift(data16bit(i), 3)
                    Case LogConversion.Linear8Bit_shifted_4
                        bd(i) = Convert8BitLinear_Shift(data16bit(i), 4)
                    Case LogConversion.Linear8Bit_shifted_5
                        bd(i) = Convert8BitLinear_Shift(data16bit(i), 5)
                    Case LogConversion.Linear8Bit_shifted_6
                        bd(i) = Convert8BitLinear_Shift(data16bit(i), 6)
                    Case LogConversion.Linear8Bit_shifted_7
                        bd(i) = Convert8BitLinear_Shift(data16bit(i), 7)
                    Case LogConversion.Linear8Bit_high
                        bd(i) = Convert8BitLinear_Shift(data16bit(i), 8)
                    Case Else
                        Throw New Exception(String.Format("Unsupported channel conversion: '{0}'", _logscale))
                End Select
            Next

            _channels(c) = New ChannelData_Hardware(_logscale, bd, cytosettings.channels(c), cytosettings, 0)
        Next
        Return New Particle(_channels, 0, cytosettings, measurement)
    End Function

    Public Shared Function Convert8BitLinear_Shift(ByVal voltage As UInt16, ByVal shift As Integer) As Byte
        ' Dropping the low bits selects which 8-bit window of the 16-bit value is kept. For
        ' example, 1000 shifted by 2 gives 250, which is returned as is, while 1000 shifted by 1
        ' gives 500, which is clamped to 251.
        voltage = voltage >> shift
        If voltage > 251 Then Return 251
        Return voltage And &HFF 'just take the lowest 8 bits

    End Function

    Public Shared Function OriginalLogConversion(ByVal voltage As UInt16) As Byte
        'Log8+4bit values according to documentation
        'Original Log
        'Channel value byte	bit 7	bit 6	bit 5	bit 4	bit 3	bit 2	bit 1	bit 0	output
        '1					0		0		0		0		0		x		x		x		0 to 7
        '2					0		0		0		0		1		x		x		x		8 to 15
        '3					0		0		0		1		x		x		x		x		16 to 31
        '4					0		0		1		x		x		x		x		x		32 to 63
        '5					0		1		x		x		x		x		x		x		64 to 127
        '6					1		x		x		x		x		x		x		x		128 to 255
        'the LSB are shown with X

        Dim voltage1 As UInt16 = voltage
        Dim log As Integer = 0
        ' Pre-shifting once makes log equal the bit index of the highest set bit: 1 gives 0, 2
        ' gives 1, and 1000 gives 9. Both 0 and 1 give 0.
        voltage1 = voltage1 >> 1

        While voltage1 > 0
            voltage1 = voltage1 >> 1
            log += 1

        End While

        'what about the linear part >9bits, here we take the last 4 bits (mask + shift)
        Dim linear As Integer = 0
        ' For larger values, the value is shifted so that the highest set bit lands at bit 4, and
        ' the mask keeps the four bits below it. For 1000, log is 9, 1000 >> 5 is 31, and 31 And
        ' 15 is 15, so the result is 9 << 4 Or 15 = 159. Values under 16 keep their own low bits,
        ' so 5 gives 37.
        If log > 3 Then
            linear = (voltage >> (log - 4)) And 15
        Else
            linear = (voltage And 15)
        End If
        'threshold set to max
        Return Math.Min(CByte(log << 4 Or linear), 251)
    End Function

    Public Shared Function Decade163bLogConversion(ByVal voltage As UInt16) As Byte

        'wrong char, not important to make this function perfect:(
        'Log8+4bit values according to documentation
        '16 – 3 bit log scale per decade ¢
        'Channel value byte	bit 7	bit 6	bit 5	bit 4	bit 3	bit 2	bit 1	bit 0	output	
        '1					0		0		0		0		0		x		x		x		0 to 8
        '2					0		0		0		0		1		x		x		x		9 to 14
        '3					0		0		0		1		x		x		x		x		15 to 27
        '4					0		0		1		x		x		x		x		x		28 to 55
        '5					0		1		x		0		x		x		x		x		56 to 97
        '6					0		1		x		1		x		x		x		x		98 to 127
        '7					1		x		0		0		x		x		x		x		128 to 202
        '8					1		x		0		1		x		x		x		x		203 to 255	
        '9					1		x		1		0		x		x		x		x		decade 3 (256 to 2047)
        '10					1		x		1		1		0		x		x		x		decade 4 (2048 to 16383)

        Dim voltage1 As Integer = voltage
        Dim msb As Integer = 0
        ' Same highest-set-bit count as in OriginalLogConversion; it is used only by the middle
        ' bands below.
        voltage1 = voltage1 >> 1

        While voltage1 > 0
            msb += 1
            voltage1 = voltage1 >> 1
        End While

        Dim log As Integer = 0
        Dim lin As Integer = 0

        ' The top bands are chosen by the two leading bits: 16384 and up by bits 15–14, then 4096
        ' to 16383 by bits 13–12. Each of these bands takes four lower bits for lin. For 20000,
        ' the top bits equal 1, so log is 13 and lin is 19 And 15 = 3, giving 211.
        If (voltage >> 14) = 3 Then
            log = 15
            lin = (voltage >> 10) And 15

        ElseIf (voltage >> 14) = 2 Then
            log = 14
            lin = (voltage >> 10) And 15

        ElseIf (voltage >> 14) = 1 Then
            log = 13
            lin = (voltage >> 10) And 15

        ElseIf (voltage >> 12) = 3 Then
            log = 12
            lin = (voltage >> 8) And 15

        ElseIf (voltage >> 12) = 2 Then
            log = 11
            lin = (voltage >> 8) And 15

        ElseIf (voltage >> 12) = 1 Then
            log = 10
            lin = (voltage >> 8) And 15

        ElseIf msb = 11 Then
            log = 9
            lin = (voltage >> 7) And 15

        ElseIf msb = 10 Then
            log = 8
            lin = (voltage >> 6) And 15

        ElseIf msb = 9 Then
            log = 7
            lin = (voltage >> 5) And 15

        ElseIf msb = 8 Then
            log = 6
            lin = (voltage >> 4) And 15

        ElseIf msb = 7 Then
            log = 5
            lin = (voltage >> 3) And 15

        ElseIf msb = 6 Then
            log = 4
            lin = (voltage >> 2) And 15

        ElseIf (voltage >> 4) = 3 Then
            log = 3
            lin = voltage And 15

        ElseIf (voltage >> 4) = 2 Then
            log = 2
            lin = voltage And 15

        ElseIf (voltage >> 4) = 1 Then
            log = 1
            lin = voltage And 15

        Else
            log = 0
            lin = voltage And 15

        End If
        ' log can reach 15, so 65535 packs to 255 and is clamped to 251, the same cap the other
        ' conversions use.
        Return Math.Min(CByte(log << 4 Or lin), 251)
    End Function

    Public Shared Function generateParticle(ByVal plength As Integer, ByVal pheight As Byte, ByVal cytosettings As SolraVikSetting, ByVal measurement As Measurement) As Particle
        'supply the particle length and height, other helpers take care of generating block data
        Dim bd(plength - 1) As Byte
        ' The Short loop variable limits plength to 32768. Each sample is a half-sine from 0 up to
        ' about pheight, and the Double is rounded when it is stored in a Byte.
        For i As Short = 0 To plength - 1
            bd(i) = Math.Sin((Math.PI / plength) * i) * (pheight)
        Next
        ' Polarized channels get an all-zero array of the same length instead of the pulse.
        Dim polarizedData(bd.Length - 1) As Byte
        Dim _channels(cytosettings.channels.Length - 1) As ChannelData_Hardware
        For c As Integer = 0 To _channels.Length - 1
            Select Case cytosettings.channels(c).Channel_Type
                Case ChannelTypesEnum.Polarized
                    ' The same bd array instance is passed to every non-polarized channel.
                    _channels(c) = New ChannelData_Hardware(1, polarizedData, cytosettings.channels(c), cytosettings, 0)
                Case Else
                    _channels(c) = New ChannelData_Hardware(1, bd, cytosettings.channels(c), cytosettings, 0)
            End Select


        Next

        Dim p As New Particle(_channels, 0, cytosettings, measurement)
        Return p
    End Function

    Public Shared Function generateBlock(ByVal cytosettings As SolraVikSetting, ByVal measurement As Measurement, ByVal generateIIFPart As Boolean) As Tuple(Of Byte(), Particle())

        Dim blocksize As Integer = measurement.getMemorySize
        Dim bytelist As New List(Of Byte)
        Dim particlelist As New List(Of Particle)
        While (bytelist.Count < (blocksize * cytosettings.channels.Length + 100))
            ' Random lengths fall between 10 and 110 samples and heights between 0 and 255, both
            ' drawn from the global Rnd sequence.
            Dim psize As Short = Math.Round(Microsoft.VisualBasic.Rnd * 100, 0) + 10
            Dim height As Byte = (Microsoft.VisualBasic.Rnd * 255)
            Dim newParticle As Particle = generateParticle(psize, height, cytosettings, measurement)
            bytelist.AddRange(newParticle.getMultiPlexedByteData)
            particlelist.Add(newParticle)
            'If adding IIF particle works then add it to the list and make sure its recognizable by giving it a size of 200
            'this will be obvious as the particles now have at least 200 bytes of memory,
            If generateIIFPart Then
                ' Because the parameter is passed ByVal, clearing it only stops later loop passes,
                ' so at most one 200-sample particle is added per block, right after the first
                ' random particle.
                generateIIFPart = False
                Dim newIIFParticle As Particle = generateParticle(200, height, cytosettings, measurement)
                bytelist.AddRange(newIIFParticle.getMultiPlexedByteData)
                particlelist.Add(newIIFParticle)
            End If
        End While

        Dim newblock As Byte() = cutBlock(bytelist, blocksize, cytosettings.channels.Length)
        Return New Tuple(Of Byte(), Particle())(newblock, particlelist.ToArray)
    End Function

    Private Shared Function cutBlock(ByVal pbytes As List(Of Byte), ByVal blocksize As Integer, ByVal nChannels As Integer) As Byte()
        Dim bytes As Byte() = pbytes.ToArray
        ' The Double is rounded to an Integer, so start ranges from 0 to 99; this is why both
        ' callers keep a 100-byte margin.
        Dim start As Integer = Microsoft.VisualBasic.Rnd * 99
        Dim newbytes(blocksize * nChannels - 1) As Byte
        ' If the list held fewer than start plus blocksize times nChannels bytes, the copy would
        ' throw; a zero blocksize gives an empty array.
        Array.ConstrainedCopy(bytes, start, newbytes, 0, newbytes.Length)
        Return newbytes
    End Function

End Class
End Namespace
