' Marks each particle against the gate-based sets of a sets list so that at most one set claims
' it, then hands the particle on unchanged. The constructor keeps only the gateBasedSet entries,
' in list order. ProcessParticle tests them in that order until one matches. Finish is simply
' passed down the chain.
Imports SolraVik.Data
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.Data.Analysis

''' <summary>
''' Particle filter
''' tests particle to all sets in a sets list which are gatebased. Only the first matching gatebased set
''' is marked as matching.
''' </summary>
Public Class ExclusiveSetsProcessor
  Implements IParticleProcessor

  Private _nextProcessor As IParticleProcessor
  Private _gateBasedSets As New List(Of gateBasedSet)

  Public Sub New(setList As SetsList, nextProcessor As IParticleProcessor)
    _nextProcessor = nextProcessor
    For Each s As CytoSet In setList
      Dim g As gateBasedSet = TryCast(s, gateBasedSet)
      If g IsNot Nothing Then
        _gateBasedSets.Add(g)
      End If
    Next
  End Sub

#If True Then
#Region "IParticleProcessor implementation"
  Public Sub ProcessParticle(p As ParticleHandling.Particle) Implements IParticleProcessor.ProcessParticle
    Dim done As Boolean = False
    ' Example: for sets A, B and C, where the particle fits B and C, A is marked false, B true,
    ' and C false without being tested.
    For Each g As Analysis.gateBasedSet In _gateBasedSets
      If done Then
        g.TestSingleParticleResult = gateBasedSet.TestSingleParticleResultEnum.return_false
      Else
        g.TestSingleParticleResult = gateBasedSet.TestSingleParticleResultEnum.not_known
        done = g.TestSingleParticle(p)
        If done Then
          g.TestSingleParticleResult = gateBasedSet.TestSingleParticleResultEnum.return_true
        Else
          g.TestSingleParticleResult = gateBasedSet.TestSingleParticleResultEnum.return_false
        End If
      End If
    Next
    ' Every particle is forwarded, whether or not a set matched.
    _nextProcessor.ProcessParticle(p)
  End Sub

  Public Sub Finish() Implements IParticleProcessor.Finish
    _nextProcessor.Finish()
  End Sub
#End Region
#End If

End Class
