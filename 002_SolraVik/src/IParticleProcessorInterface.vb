''' <summary>
''' One step of the particle pipeline: gets the particles one by one, then Finish once at the end.
''' </summary>
Public Interface IParticleProcessor
    Sub ProcessParticle(p As Data.ParticleHandling.Particle)
    Sub Finish()
End Interface
