Imports System.Drawing
Imports SolraVik.Data.ParticleHandling

Namespace Data.Analysis

    ''' <summary>
    ''' Kind of a set. Several names stand for the same kind (the application uses both).
    ''' </summary>
    Public Enum cytoSetType
        all = 0
        DefaultSet = all
        [Default] = all
        DefaultAll = all
        GateBasedSet = 1
        gateBased = GateBasedSet
        IndexBasedSet = 2
        index = IndexBasedSet
        combinedSet = 3
        combined = combinedSet
        OrSet = 4
        ImageFocusSet = 5
        image = ImageFocusSet
        remainingParticleSet = 6
        unAssigned = remainingParticleSet
        Successfullycroppedimages = 7
        FailedCropImages = 8
        DensitySet = 9
        phenotype = 10
        phenotypeImageIndexBasedSet = 11
        GateParentSet = 12
    End Enum

    ''' <summary>How a combined set joins its two sets.</summary>
    Public Enum SetsCombinationType
        Plus
        Intersection
        Minus
        [Or] = Plus
        [And] = Intersection
        AndNot = Minus
    End Enum

    ''' <summary>Colours handed out to new sets in turn.</summary>
    Public Class CytoSetDefaultColors
        Private Shared ReadOnly _colors As Color() = {Color.Red, Color.Blue, Color.Green, Color.Orange, Color.Purple, Color.Brown, Color.Magenta, Color.Teal, Color.Olive, Color.Navy}
        Private Shared _next As Integer = 0

        Public Shared Function getNextColor() As Color
            Dim c = _colors(_next Mod _colors.Length)
            _next += 1
            Return c
        End Function

        Public Shared Sub resetCounter()
            _next = 0
        End Sub
    End Class

    ''' <summary>Colours of a density plot of a set: from light to the set colour.</summary>
    Public Class DensityColorBand
        Public ReadOnly Colors As Color()

        Public Sub New(c As Color)
            Colors = {Color.FromArgb(c.A, (c.R + 510) \ 3, (c.G + 510) \ 3, (c.B + 510) \ 3), c}
        End Sub
    End Class

    ''' <summary>
    ''' A named selection of the particles of a data file. ParticleIndices are positions in
    ''' datafile.SplittedParticles, computed when first asked for after a change.
    ''' </summary>
    <Serializable>
    Public MustInherit Class CytoSet
        Private _name As String
        Private ReadOnly _type As cytoSetType
        Private _color As Color
        Private _listID As Integer = -1
        Private _visible As Boolean = True
        Private _invalid As Boolean
        <NonSerialized> Private _datafile As DataFileWrapper
        <NonSerialized> Private _particleIndices As Integer()

        Public Sub New(name As String, type As cytoSetType, myColor As Color)
            _name = name
            _type = type
            _color = myColor
        End Sub

        Public Sub New(name As String, type As cytoSetType, myColor As Color, datafile As DataFileWrapper)
            Me.New(name, type, myColor)
            _datafile = datafile
        End Sub

        Public Sub New(name As String, type As cytoSetType, myColor As Color, datafile As DataFileWrapper, listId As Integer, vis As Boolean)
            Me.New(name, type, myColor, datafile)
            _listID = listId
            _visible = vis
        End Sub

        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
            End Set
        End Property

        Public ReadOnly Property type As cytoSetType
            Get
                Return _type
            End Get
        End Property

        Public Property colorOfSet As Color
            Get
                Return _color
            End Get
            Set(value As Color)
                _color = value
            End Set
        End Property

        ''' <summary>Inverse of the set colour, for lines drawn over the set.</summary>
        Public ReadOnly Property contrastingColor As Color
            Get
                Return Color.FromArgb(255 - _color.R, 255 - _color.G, 255 - _color.B)
            End Get
        End Property

        Public ReadOnly Property densityColorband As DensityColorBand
            Get
                Return New DensityColorBand(_color)
            End Get
        End Property

        ''' <summary>Identifies the set in a SetsList (the default set has 0); -1 until the set is added to one.</summary>
        Public Property ListID As Integer
            Get
                Return _listID
            End Get
            Set(value As Integer)
                _listID = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
            End Set
        End Property

        ''' <summary>Set when the definition changed; cleared by whoever recalculated the set.</summary>
        Public Property Invalid As Boolean
            Get
                Return _invalid
            End Get
            Set(value As Boolean)
                _invalid = value
            End Set
        End Property

        ''' <summary>A set that only exists as part of another set (not listed on its own).</summary>
        Public Overridable ReadOnly Property ChildOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Property datafile As DataFileWrapper
            Get
                Return _datafile
            End Get
            Set(value As DataFileWrapper)
                _datafile = value
                _particleIndices = Nothing
            End Set
        End Property

        ''' <summary>Indices (in datafile.SplittedParticles) of the particles in the set; empty without a data file.</summary>
        Public Property ParticleIndices As Integer()
            Get
                If _particleIndices Is Nothing Then RecalculateParticleIndices()
                Return _particleIndices
            End Get
            Protected Set(value As Integer())
                _particleIndices = value
            End Set
        End Property

        Public Sub RecalculateParticleIndices()
            If _datafile Is Nothing Then
                _particleIndices = {}
            Else
                _particleIndices = CalculateParticleIndices(_datafile.SplittedParticles)
            End If
        End Sub

        ''' <summary>By default the indices of the particles that pass TestSingleParticle.</summary>
        Protected Overridable Function CalculateParticleIndices(particles As Particle()) As Integer()
            Dim res As New List(Of Integer)
            For i = 0 To particles.Length - 1
                If TestSingleParticle(particles(i)) Then res.Add(i)
            Next
            Return res.ToArray()
        End Function

        Public MustOverride Function TestSingleParticle(p As Particle) As Boolean

        Public ReadOnly Property Particles As Particle()
            Get
                If _datafile Is Nothing Then Return {}
                Dim all = _datafile.SplittedParticles
                Return ParticleIndices.Select(Function(i) all(i)).ToArray()
            End Get
        End Property

        Public ReadOnly Property ParticleIDs As Integer()
            Get
                Return Particles.Select(Function(p) p.ID).ToArray()
            End Get
        End Property

        ''' <summary>Part (0 to 1) of all particles of the file that are in the set.</summary>
        Public ReadOnly Property Percentage As Double
            Get
                If _datafile Is Nothing OrElse _datafile.SplittedParticles.Length = 0 Then Return 0
                Return ParticleIndices.Length / _datafile.SplittedParticles.Length
            End Get
        End Property

        ''' <summary>Particles of the set per µL: the file's concentration times the set's part of it.</summary>
        Public ReadOnly Property Concentration(mode As ConcentrationModeEnum) As Double
            Get
                If _datafile Is Nothing Then Return 0
                Return _datafile.Concentration(mode) * Percentage
            End Get
        End Property

        ''' <summary>A copy with the same ListID (a SetsList gives it a new one when added beside the original).</summary>
        Public Overridable Function Clone() As CytoSet
            Return DirectCast(MemberwiseClone(), CytoSet)
        End Function

        Public Overrides Function ToString() As String
            Return _name
        End Function
    End Class
End Namespace
