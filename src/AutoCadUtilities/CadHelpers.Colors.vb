Imports Autodesk.AutoCAD.DatabaseServices

Namespace AutoCadUtilities
Partial Module CadHelpers

    ''' <summary>
    ''' The colour an entity is drawn in: its own, or its layer's where it is ByLayer.
    ''' </summary>
    Public Function GetEntityColor(current As Entity) As Autodesk.AutoCAD.Colors.Color
        If current.Color.IsByLayer Then
            Return DirectCast(current.LayerId.GetObject(OpenMode.ForRead), LayerTableRecord).Color
        End If
        Return current.Color
    End Function

End Module
End Namespace
