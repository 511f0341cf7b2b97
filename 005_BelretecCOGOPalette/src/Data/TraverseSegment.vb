' Holds a traverse segment's arc kind, eUnknown until set, and its radial in and out angles.
Namespace Data
Public Class TraverseSegment

    Public Property ArcType As ArcDefinitionType = ArcDefinitionType.eUnknown

    Public Property RadialInAngle As Double

    Public Property RadialOutAngle As Double

End Class
End Namespace
