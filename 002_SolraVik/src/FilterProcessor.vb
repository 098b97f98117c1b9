Imports SolraVik.Data
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.Data.Analysis

''' <summary>
''' Filters particles based on the given set (particle selection) and passes to the next processor.
''' </summary>
Public Class FilterProcessor
  Implements IParticleProcessor

  Private ReadOnly _next As IParticleProcessor
  Private ReadOnly _set As CytoSet

  Public Sub New(s As CytoSet, n As IParticleProcessor)
    _set = s
    _next = n
  End Sub

#If True Then
#Region "IParticleProcessor Implementation"
  Public Sub ProcessParticle(p As ParticleHandling.Particle) Implements IParticleProcessor.ProcessParticle
    ' Particles outside the set go no further.
    If _set.TestSingleParticle(p) Then
      _next.ProcessParticle(p)
    End If
  End Sub

  Public Sub Finish() Implements IParticleProcessor.Finish
    ' Forwarded even if no particle passed, so later processors can finish their output.
    _next.Finish()
  End Sub
#End Region
#End If

End Class
