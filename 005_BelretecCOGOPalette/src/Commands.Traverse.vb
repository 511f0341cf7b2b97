' Holds the shared traverse, which COGOPalette replaces on each run, and two shared points that
' are kept for point picking.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Partial Class Commands

    Friend Shared g_traverse As Traverse
    Friend Shared g_lastPointForPick As Point3d 'Autodesk.AutoCAD.Geometry.Point3d
    Friend Shared g_returnedPoint As Point3d 'Autodesk.AutoCAD.Geometry.Point3d

End Class
