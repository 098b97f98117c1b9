Imports System.Drawing
Imports SolraVik.CytoSettings
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.Data.ParticleHandling.Channel

Namespace Data.Analysis

    ''' <summary>All particles of the file.</summary>
    <Serializable>
    Public Class DefaultSet
        Inherits CytoSet

        Public Const DefaultName As String = "Default (all)"

        Public Sub New(c As Color)
            MyBase.New(DefaultName, cytoSetType.DefaultSet, c, Nothing, 0, True)
        End Sub

        Public Sub New(datafile As DataFileWrapper, c As Color, listId As Integer, visible As Boolean)
            MyBase.New(DefaultName, cytoSetType.DefaultSet, c, datafile, listId, visible)
        End Sub

        Public Overrides Function TestSingleParticle(p As Particle) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>The particles inside all of its gates (none while it has no gate).</summary>
    <Serializable>
    Public Class gateBasedSet
        Inherits CytoSet

        ''' <summary>A result fixed from outside for the particle at hand (exclusive sets), or not_known.</summary>
        Public Enum TestSingleParticleResultEnum
            not_known
            return_true
            return_false
        End Enum

        Private _gates As New List(Of Gate)
        <NonSerialized> Private _testResult As TestSingleParticleResultEnum

        Public Sub New(name As String, c As Color)
            MyBase.New(name, cytoSetType.GateBasedSet, c)
        End Sub

        Public Sub New(name As String, c As Color, datafile As DataFileWrapper)
            MyBase.New(name, cytoSetType.GateBasedSet, c, datafile)
        End Sub

        ''' <summary>A new set with the name, colour and gates of another one.</summary>
        Public Sub New(other As CytoSet)
            MyBase.New(other.Name, cytoSetType.GateBasedSet, other.colorOfSet, other.datafile)
            Dim g = TryCast(other, gateBasedSet)
            If g IsNot Nothing Then _gates.AddRange(g._gates)
        End Sub

        ''' <summary>The same set (same ListID) on another data file.</summary>
        Public Sub New(datafile As DataFileWrapper, other As CytoSet)
            Me.New(other)
            Me.datafile = datafile
            ListID = other.ListID
            Visible = other.Visible
        End Sub

        Public ReadOnly Property allGates As List(Of Gate)
            Get
                Return _gates
            End Get
        End Property

        Public Property TestSingleParticleResult As TestSingleParticleResultEnum
            Get
                Return _testResult
            End Get
            Set(value As TestSingleParticleResultEnum)
                _testResult = value
            End Set
        End Property

        Public Sub addGate(g As Gate)
            _gates.Add(g)
            Changed()
        End Sub

        ''' <summary>Removes the gates shown on a plot with these axes.</summary>
        Public Sub deleteGate(xAxis As Axis, yAxis As Axis)
            _gates.RemoveAll(Function(g) g.HasAxis(xAxis, yAxis))
            Changed()
        End Sub

        ''' <summary>Puts the gate in place of the one on the same axes.</summary>
        Friend Sub replaceGate(gate As Gate)
            Dim i = _gates.FindIndex(Function(g) g.Type = gate.Type AndAlso SameAxes(g, gate))
            If i >= 0 Then _gates(i) = gate Else _gates.Add(gate)
            Changed()
        End Sub

        Private Shared Function SameAxes(a As Gate, b As Gate) As Boolean
            Dim a1 = TryCast(a, Gate1D), b1 = TryCast(b, Gate1D)
            If a1 IsNot Nothing OrElse b1 IsNot Nothing Then Return a1 IsNot Nothing AndAlso b1 IsNot Nothing AndAlso a1.Axis = b1.Axis
            Return DirectCast(a, Gate2D).XAxis = DirectCast(b, Gate2D).XAxis AndAlso DirectCast(a, Gate2D).YAxis = DirectCast(b, Gate2D).YAxis
        End Function

        Private Sub Changed()
            Invalid = True
            ParticleIndices = Nothing
        End Sub

        Public Function findGate(xAxis As Axis, yAxis As Axis) As IGate
            Return _gates.FirstOrDefault(Function(g) g.HasAxis(xAxis, yAxis))
        End Function

        Public Function hasGateInDimension(xAxis As Axis, yAxis As Axis) As Boolean
            Return findGate(xAxis, yAxis) IsNot Nothing
        End Function

        Private Function InAllGates(p As Particle) As Boolean
            Return _gates.Count > 0 AndAlso _gates.All(Function(g) g.TestSingleParticle(p))
        End Function

        Public Overrides Function TestSingleParticle(p As Particle) As Boolean
            Select Case _testResult
                Case TestSingleParticleResultEnum.return_true : Return True
                Case TestSingleParticleResultEnum.return_false : Return False
            End Select
            Return InAllGates(p)
        End Function

        Protected Overrides Function CalculateParticleIndices(particles As Particle()) As Integer()
            Return Enumerable.Range(0, particles.Length).Where(Function(i) InAllGates(particles(i))).ToArray()
        End Function

        ''' <summary>Removes the particles already taken by the sets before this one (exclusive sets).</summary>
        Public Sub CalculateExclusiveParticleIndices(earlierSets As List(Of Integer()))
            Dim taken As New HashSet(Of Integer)(earlierSets.SelectMany(Function(s) s))
            ParticleIndices = ParticleIndices.Where(Function(i) Not taken.Contains(i)).ToArray()
        End Sub

        Public Overrides Function Clone() As CytoSet
            Dim c = DirectCast(MyBase.Clone(), gateBasedSet)
            c._gates = New List(Of Gate)(_gates)
            Return c
        End Function
    End Class

    ''' <summary>Two sets joined: Plus (either), Intersection (both) or Minus (the first but not the second).</summary>
    <Serializable>
    Public Class combinedSet
        Inherits CompositeSet

        Private _set1 As CytoSet
        Private _set2 As CytoSet
        Private ReadOnly _mode As SetsCombinationType

        Public Sub New(name As String, c As Color, set1 As CytoSet, set2 As CytoSet, mode As SetsCombinationType)
            MyBase.New(name, cytoSetType.combinedSet, c)
            _set1 = set1
            _set2 = set2
            _mode = mode
        End Sub

        Public Sub New(name As String, c As Color, set1 As CytoSet, set2 As CytoSet, mode As SetsCombinationType, datafile As DataFileWrapper, listId As Integer, visible As Boolean)
            MyBase.New(name, cytoSetType.combinedSet, c, datafile, listId, visible)
            _set1 = set1
            _set2 = set2
            _mode = mode
        End Sub

        Public ReadOnly Property Set1 As CytoSet
            Get
                Return _set1
            End Get
        End Property

        Public ReadOnly Property Set2 As CytoSet
            Get
                Return _set2
            End Get
        End Property

        Public ReadOnly Property GateCombination As SetsCombinationType
            Get
                Return _mode
            End Get
        End Property

        Public Overrides ReadOnly Property ChildSets As List(Of CytoSet)
            Get
                Return New List(Of CytoSet) From {_set1, _set2}
            End Get
        End Property

        Public Sub UpdateSubSets(set1 As CytoSet, set2 As CytoSet)
            _set1 = set1
            _set2 = set2
            ParticleIndices = Nothing
        End Sub

        Public Overrides Function TestSingleParticle(p As Particle) As Boolean
            Select Case _mode
                Case SetsCombinationType.Plus : Return _set1.TestSingleParticle(p) OrElse _set2.TestSingleParticle(p)
                Case SetsCombinationType.Intersection : Return _set1.TestSingleParticle(p) AndAlso _set2.TestSingleParticle(p)
                Case Else : Return _set1.TestSingleParticle(p) AndAlso Not _set2.TestSingleParticle(p)
            End Select
        End Function

        ''' <summary>From the indices of the two sets (so exclusive-set results carry over).</summary>
        Protected Overrides Function CalculateParticleIndices(particles As Particle()) As Integer()
            Dim a = _set1.ParticleIndices, b = _set2.ParticleIndices
            Select Case _mode
                Case SetsCombinationType.Plus : Return a.Union(b).OrderBy(Function(i) i).ToArray()
                Case SetsCombinationType.Intersection : Return a.Intersect(b).OrderBy(Function(i) i).ToArray()
                Case Else : Return a.Except(b).OrderBy(Function(i) i).ToArray()
            End Select
        End Function
    End Class

    ''' <summary>The particles in any of its sets.</summary>
    <Serializable>
    Public Class OrSet
        Inherits CompositeSet

        Private _sets As List(Of CytoSet)
        Private ReadOnly _autoSet As Boolean

        ''' <summary>autoSet: made only as one side of a combined set (shown under it, not on its own).</summary>
        Public Sub New(name As String, c As Color, sets As List(Of CytoSet), autoSet As Boolean)
            MyBase.New(name, cytoSetType.OrSet, c)
            _sets = New List(Of CytoSet)(sets)
            _autoSet = autoSet
        End Sub

        Public Sub New(sets As List(Of CytoSet), autoSet As Boolean)
            Me.New(GenerateName(sets), CytoSetDefaultColors.getNextColor(), sets, autoSet)
        End Sub

        Public Sub New(name As String, c As Color, sets As List(Of CytoSet), datafile As DataFileWrapper, autoSet As Boolean)
            Me.New(name, c, sets, autoSet)
            Me.datafile = datafile
        End Sub

        Public Sub New(name As String, c As Color, sets As List(Of CytoSet), datafile As DataFileWrapper, autoSet As Boolean, listId As Integer, visible As Boolean)
            Me.New(name, c, sets, datafile, autoSet)
            ListID = listId
            Me.Visible = visible
        End Sub

        Public Shared Function GenerateName(sets As IEnumerable(Of CytoSet)) As String
            Return String.Join(" Or ", sets.Select(Function(s) s.Name))
        End Function

        Public ReadOnly Property AutoSet As Boolean
            Get
                Return _autoSet
            End Get
        End Property

        Public Overrides ReadOnly Property ChildOnly As Boolean
            Get
                Return _autoSet
            End Get
        End Property

        Public ReadOnly Property SetList As List(Of CytoSet)
            Get
                Return _sets
            End Get
        End Property

        Public Overrides ReadOnly Property ChildSets As List(Of CytoSet)
            Get
                Return _sets
            End Get
        End Property

        Public Sub UpdateSets(sets As List(Of CytoSet))
            _sets = New List(Of CytoSet)(sets)
            ParticleIndices = Nothing
        End Sub

        Public Overrides Function TestSingleParticle(p As Particle) As Boolean
            Return _sets.Any(Function(s) s.TestSingleParticle(p))
        End Function

        Protected Overrides Function CalculateParticleIndices(particles As Particle()) As Integer()
            Return _sets.SelectMany(Function(s) s.ParticleIndices).Distinct().OrderBy(Function(i) i).ToArray()
        End Function

        Public Overrides Function Clone() As CytoSet
            Dim c = DirectCast(MyBase.Clone(), OrSet)
            c._sets = New List(Of CytoSet)(_sets)
            Return c
        End Function
    End Class

    ''' <summary>The particles that no gate-based set of the list holds.</summary>
    <Serializable>
    Public Class UnassignedParticlesSet
        Inherits CytoSet

        Public Property allSets As SetsList

        Public Sub New(sets As SetsList, c As Color)
            MyBase.New("Remaining particles", cytoSetType.remainingParticleSet, c)
            allSets = sets
        End Sub

        Public Sub New(sets As SetsList, c As Color, datafile As DataFileWrapper, listId As Integer, visible As Boolean)
            MyBase.New("Remaining particles", cytoSetType.remainingParticleSet, c, datafile, listId, visible)
            allSets = sets
        End Sub

        Private ReadOnly Property GateSets As IEnumerable(Of gateBasedSet)
            Get
                Return allSets.OfType(Of gateBasedSet)()
            End Get
        End Property

        Public Overrides Function TestSingleParticle(p As Particle) As Boolean
            Return Not GateSets.Any(Function(s) s.TestSingleParticle(p))
        End Function

        Protected Overrides Function CalculateParticleIndices(particles As Particle()) As Integer()
            Dim taken As New HashSet(Of Integer)(GateSets.SelectMany(Function(s) s.ParticleIndices))
            Return Enumerable.Range(0, particles.Length).Where(Function(i) Not taken.Contains(i)).ToArray()
        End Function
    End Class

    ''' <summary>The particles with an image.</summary>
    <Serializable>
    Public Class AllImagesSet
        Inherits CytoSet

        Public Sub New()
            MyBase.New("All images", cytoSetType.image, Color.DarkGray)
        End Sub

        Public Sub New(datafile As DataFileWrapper, listId As Integer, visible As Boolean)
            MyBase.New("All images", cytoSetType.image, Color.DarkGray, datafile, listId, visible)
        End Sub

        Public Overrides Function TestSingleParticle(p As Particle) As Boolean
            Return p.hasImage
        End Function
    End Class

    ''' <summary>The imaged particles whose image was cropped to the particle.</summary>
    <Serializable>
    Public Class SuccessFullyCroppedImagesSet
        Inherits CytoSet

        Public Sub New()
            MyBase.New("Successfully cropped images", cytoSetType.Successfullycroppedimages, Color.LimeGreen)
        End Sub

        Public Sub New(datafile As DataFileWrapper, listId As Integer, visible As Boolean)
            MyBase.New("Successfully cropped images", cytoSetType.Successfullycroppedimages, Color.LimeGreen, datafile, listId, visible)
        End Sub

        Public Overrides Function TestSingleParticle(p As Particle) As Boolean
            Return CropResult(p) = CytoImage.CropResultEnum.Succeeded
        End Function

        ''' <summary>The crop result of an imaged particle (cropping it when not done yet), else NotProcessed.</summary>
        Friend Shared Function CropResult(p As Particle) As CytoImage.CropResultEnum
            Dim ip = TryCast(p, ImagedParticle)
            If ip Is Nothing Then Return CytoImage.CropResultEnum.NotProcessed
            If Not ip.IsProcessed Then ip.ImageHandling.ProcessedImage.Dispose()
            Return ip.CroppedResult
        End Function
    End Class

    ''' <summary>The imaged particles whose image could not be cropped.</summary>
    <Serializable>
    Public Class FailedCropImagesSet
        Inherits CytoSet

        Public Sub New()
            MyBase.New("Failed crop images", cytoSetType.FailedCropImages, Color.OrangeRed)
        End Sub

        Public Sub New(datafile As DataFileWrapper, listId As Integer, visible As Boolean)
            MyBase.New("Failed crop images", cytoSetType.FailedCropImages, Color.OrangeRed, datafile, listId, visible)
        End Sub

        Public Overrides Function TestSingleParticle(p As Particle) As Boolean
            Return SuccessFullyCroppedImagesSet.CropResult(p) = CytoImage.CropResultEnum.Failed
        End Function
    End Class

    ''' <summary>
    ''' Imaged particles by focus: the ratio of the image channel's height to the side scatter
    ''' channel's height lies between ratioMin and ratioMax.
    ''' </summary>
    <Serializable>
    Public Class ImageFocusSet
        Inherits CytoSet

        Public Enum FocusEnum
            BelowFocus
            InFocus
            AboveFocus
        End Enum

        Private ReadOnly _focus As FocusEnum
        Public Property ratioMin As Single
        Public Property ratioMax As Single

        Public Sub New(focus As FocusEnum, datafile As DataFileWrapper, min As Single, max As Single)
            MyBase.New(FocusName(focus), cytoSetType.ImageFocusSet, Color.Gray, datafile)
            _focus = focus
            ratioMin = min
            ratioMax = max
        End Sub

        ''' <summary>The same set (same ListID) on another data file.</summary>
        Public Sub New(other As ImageFocusSet, datafile As DataFileWrapper)
            MyBase.New(other.Name, cytoSetType.ImageFocusSet, other.colorOfSet, datafile, other.ListID, other.Visible)
            _focus = other._focus
            ratioMin = other.ratioMin
            ratioMax = other.ratioMax
        End Sub

        Private Shared Function FocusName(f As FocusEnum) As String
            Select Case f
                Case FocusEnum.BelowFocus : Return "Below focus"
                Case FocusEnum.InFocus : Return "In focus"
                Case Else : Return "Above focus"
            End Select
        End Function

        Public ReadOnly Property Focus As FocusEnum
            Get
                Return _focus
            End Get
        End Property

        Public Overrides Function TestSingleParticle(p As Particle) As Boolean
            If Not p.hasImage Then Return False
            Dim ratio = p.getChannelByType(ChannelTypesEnum.Image)(ChannelData.ParameterSelector.Height) / p.getChannelByType(ChannelTypesEnum.SideScat)(ChannelData.ParameterSelector.Height)
            Return ratioMin <= ratio AndAlso ratio <= ratioMax
        End Function

        ''' <summary>
        ''' Gives the focus sets of the list the limits: below focus under lowerLimit, in focus
        ''' from lowerLimit to upperLimit, above focus over upperLimit.
        ''' </summary>
        Public Shared Sub UpdateImageFocusSets(sets As SetsList, lowerLimit As Single, upperLimit As Single)
            For Each s In sets.OfType(Of ImageFocusSet)()
                Select Case s.Focus
                    Case FocusEnum.BelowFocus
                        s.ratioMin = -Single.MaxValue
                        s.ratioMax = lowerLimit - 0.000001F
                    Case FocusEnum.InFocus
                        s.ratioMin = lowerLimit
                        s.ratioMax = upperLimit
                    Case FocusEnum.AboveFocus
                        s.ratioMin = upperLimit + 0.000001F
                        s.ratioMax = Single.MaxValue
                End Select
                s.Invalid = True
                s.RecalculateParticleIndices()
            Next
        End Sub
    End Class
End Namespace
