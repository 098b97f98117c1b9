Imports System.Data
Namespace Calibration

    ''' <summary>
    ''' Represents the IMC calibration
    ''' </summary> 
    <Serializable()>
    Public Class IMC

        Private _TOFFactor As Double
        Private _channelMaxFactors() As Double

        Private _calibrationDate As DateTime
        Private _datafile As SolraVik.Data.Data.DataFile
        Private _selectionSet As DataSet

        Public ReadOnly Property TOFFactor As Double
            Get
                Return _TOFFactor
            End Get
        End Property

        Public ReadOnly Property ChannelMaxFactor As Double()
            Get
                Return _channelMaxFactors
            End Get
        End Property

        Public Sub New(channelMaxFactors() As Double, TOFFactor As Double, Optional d As SolraVik.Data.Data.DataFile = Nothing,
                       Optional selectionSet As DataSet = Nothing)

            _channelMaxFactors = channelMaxFactors
            _TOFFactor = TOFFactor
            _calibrationDate = Now()
            _datafile = d
            _selectionSet = selectionSet
        End Sub

        Public ReadOnly Property CalbrationDate As DateTime
            Get
                Return _calibrationDate
            End Get
        End Property
    End Class

End Namespace
