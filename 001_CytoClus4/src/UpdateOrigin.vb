''' <summary>
''' Which view a particle selection came from, so that view does not redo the selection itself.
''' </summary>
Public Enum UpdateOrigin
    Unknown
    DotPlot
    PulsePlot
    IifSideViewer
End Enum
