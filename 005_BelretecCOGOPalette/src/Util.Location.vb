Imports Autodesk.AutoCAD.Geometry

Partial Friend Class Util
    ''' <summary>
    ''' Reads "x,y" or "x,y,z" as coordinates; any other text names a COGO point by name or
    ''' number. Nothing, empty text, unreadable coordinates or an unknown point give False.
    ''' </summary>
    Public Shared Function GetLocation(ByVal s As String, ByRef pt As Point3d) As Boolean
        If String.IsNullOrEmpty(s) OrElse s.Trim() = "" Then
            Return False
        End If
        If s.Contains(",") Then
            Try
                Dim p As Point3d? = StringToPoint(s)
                If p Is Nothing Then Return False
                pt = p.Value
                Return True
            Catch
                Return False
            End Try
        End If
        Return GetCogoPoint(s.Trim(), pt)
    End Function
End Class
