''' <summary>
''' Names the five record kinds: PlotHeader, PlotMeasurement, Tree, Regen and Fuel.
''' </summary>
Public Enum RecordType
    PlotHeader
    PlotMeasurement
    Tree
    Regen
    Fuel
End Enum
