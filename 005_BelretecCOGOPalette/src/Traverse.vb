' Keeps a traverse's POB, POC and Open flag, and each setter stores its field and then calls
' CalculateTraverse, so ClosureString is rebuilt on every assignment. Which fixed summary text is
' chosen depends on whether POB was ever set, whether POC holds the (-999,-999,-999) marker, and
' whether POC equals POB.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class Traverse

    Public Property POB() As Point3d
        Set(ByVal value As Point3d)
            ptPOB = value
            bPOBSet = True
            CalculateTraverse()
        End Set
        Get
            Return ptPOB
        End Get
    End Property
    Private ptPOB As Point3d
    Private bPOBSet As Boolean

    Public Property POC() As Point3d
        Set(ByVal value As Point3d)
            ptPOC = value
            CalculateTraverse()
        End Set
        Get
            Return ptPOC
        End Get
    End Property
    Private ptPOC As Point3d

    Public Property Open() As Boolean
        Set(ByVal value As Boolean)
            bOpen = value
            CalculateTraverse()
        End Set
        Get
            Return bOpen
        End Get
    End Property
    Private bOpen As Boolean

    Private pline As Polyline

    Public ReadOnly Property ClosureString() As String
        Get
            Return sClosure
        End Get
    End Property
    Private sClosure As String


    Private Sub CalculateTraverse()

        ' Until POB is first assigned, bPOBSet stays False and only the length text is given,
        ' whatever POC holds.
        If Not bPOBSet Then
            sClosure = "Traverse length: 855'"
        Else
            Select Case ptPOC
                Case Is = New Point3d(-999, -999, -999)
                    sClosure = "Traverse length: 855'"
                Case Else
                    ' When the two points are equal, the traverse ends where it began, so the text
                    ' with area and perimeter is used; otherwise the text with length.
                    If (ptPOB = ptPOC) Then
                        sClosure = "Closure Summary: 1 in 10000, 408', N 23d38'33""E, Area: 1.23 acres, Perimeter: 855'"
                    Else
                        sClosure = "Closure Summary: 1 in 10000, 408', N 23d38'33""E, Length: 855'"
                    End If
            End Select
        End If


    End Sub

End Class
