' Intercepts transforms so that block references with one particular name never end up rotated.
' For such a block, the incoming transform is replaced by three steps: undo the block's current
' rotation, move the insertion point by the same amount the original transform would, and apply
' the original transform's uniform scale about the moved point. The replacement runs inside its
' own committed transaction. Any other entity, or any call made while no document is current, gets
' the original transform unchanged.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.Geometry
Imports Text.Lookup


Namespace SelleTra
Public Class KeepStraightOverrule
    Inherits TransformOverrule

    Public Overrides Sub TransformBy(entity As Entity, transform As Matrix3d)
        ' When there is no current document, only the base call applies the transform.
        If JTBW_AutoCAD.Commons1.ThisDocument IsNot Nothing Then
            Dim blkEnt As BlockReference
            Dim blockScale As Double
            Dim movP As Point3d
            Dim deltaP As Vector3d
            blkEnt = CType(entity, BlockReference)
            ' Table inherits from BlockReference, so tables are excluded explicitly. Erased blocks
            ' also pass straight through to the base call.
            If blkEnt IsNot Nothing AndAlso blkEnt.IsErased = False AndAlso TypeOf blkEnt IsNot Table Then
                Dim pInsertionPoint As Point3d = blkEnt.Position

                movP = pInsertionPoint.TransformBy(transform)
                deltaP = pInsertionPoint.GetVectorTo(movP)
                ' GetScale gives the transform's uniform scale factor, which is reapplied so that
                ' resizing still works.
                blockScale = transform.GetScale

                Dim blockOCS As Matrix3d
                Dim cstransform As Matrix3d
                ' The block name is compared in upper case, so the match ignores case.
                If UCase(blkEnt.Name) = StringTable.GetString193() Then
                    Using pTrans As Transaction = JTBW_AutoCAD.Commons1.NewTrans(Nothing)
                        transform = Matrix3d.Displacement(deltaP)
                        If blkEnt.Rotation <> 0 Then
                            'compensates for previous rotation of blockref
                            blockOCS = Matrix3d.Rotation(-blkEnt.Rotation, blkEnt.Normal, pInsertionPoint)
                            ' PreMultiplyBy applies the rotation first and then the displacement.
                            ' The rotation turns the block back to 0 about its old insertion
                            ' point, and the displacement then moves it to movP. For example, a
                            ' block at 30° that is rotated by 45° ends up at the new point with
                            ' rotation 0.
                            transform = blockOCS.PreMultiplyBy(transform)
                        End If
                        'scale
                        cstransform = Matrix3d.Scaling(blockScale, movP)
                        ' Scaling about movP leaves movP where it is, so the final insertion point
                        ' is the same as the original transform would give.
                        transform = transform.PreMultiplyBy(cstransform)
                        MyBase.TransformBy(entity, transform)
                        pTrans.Commit()
                    End Using
                    ' Returning here stops the base call at the end from applying the original
                    ' transform a second time.
                    Exit Sub
                End If
            End If
        End If
        MyBase.TransformBy(entity, transform)
    End Sub


End Class
End Namespace
