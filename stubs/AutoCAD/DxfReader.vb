' Stand-in for AutoCAD's DXF input: reads the subset that the drawings here use, sections HEADER
' ($INSUNITS) and ENTITIES (LINE, TEXT, ATTDEF); anything else is skipped.
Imports System.Globalization
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Namespace Autodesk.AutoCAD.DatabaseServices

    Friend Module DxfReader

        Friend Function Read(fileName As String, db As Database) As List(Of Entity)
            Dim lines = IO.File.ReadAllLines(fileName)
            Dim entities As New List(Of Entity)
            Dim section = "", variable = ""
            Dim current As Entity = Nothing
            Dim p(5) As Double
            For i = 0 To lines.Length - 2 Step 2
                Dim code = CInt(lines(i).Trim()), value = lines(i + 1).Trim()
                If code = 0 Then
                    If current IsNot Nothing Then entities.Add(Finish(current, p))
                    current = Nothing
                    Array.Clear(p, 0, p.Length)
                    If value = "ENDSEC" Then section = ""
                    If section = "ENTITIES" Then current = Create(value)
                ElseIf code = 2 AndAlso section = "" Then
                    section = value
                ElseIf section = "HEADER" Then
                    If code = 9 Then variable = value
                    If code = 70 AndAlso variable = "$INSUNITS" Then db.Insunits = CType(CInt(value), UnitsValue)
                ElseIf current IsNot Nothing Then
                    Dim text = TryCast(current, DBText)
                    Select Case code
                        Case 8 : current.Layer = value
                        Case 62 : current.Color = Color.FromColorIndex(ColorMethod.ByAci, CShort(value))
                        ' Extrusion codes 210/220/230 are never read, so points are always taken
                        ' as world XY coordinates, whereas AutoCAD interprets TEXT points in the
                        ' entity's own coordinate system.
                        Case 10, 20, 30, 11, 21, 31 : p((code Mod 10) * 3 + code \ 10 - 1) = Number(value)
                        Case 40 : If text IsNot Nothing Then text.Height = Number(value)
                        Case 50 : If text IsNot Nothing Then text.Rotation = Number(value) * Math.PI / 180
                        Case 1 : If text IsNot Nothing Then text.TextString = value
                        Case 2 : If TypeOf current Is AttributeDefinition Then DirectCast(current, AttributeDefinition).Tag = value
                        Case 70 : If TypeOf current Is AttributeDefinition Then DirectCast(current, AttributeDefinition).Invisible = (CInt(value) And 1) = 1
                    End Select
                End If
            Next
            Return entities
        End Function

        Private Function Number(value As String) As Double
            Return Double.Parse(value, CultureInfo.InvariantCulture)
        End Function

        Private Function Create(type As String) As Entity
            Select Case type
                Case "LINE" : Return New Line()
                Case "TEXT" : Return New DBText()
                Case "ATTDEF" : Return New AttributeDefinition()
            End Select
            Return Nothing
        End Function

        ''' <summary>Sets the first point (10/20/30) and the second (11/21/31) read for the entity.</summary>
        Private Function Finish(entity As Entity, p As Double()) As Entity
            Dim first As New Point3d(p(0), p(1), p(2)), second As New Point3d(p(3), p(4), p(5))
            If TypeOf entity Is Line Then
                DirectCast(entity, Line).StartPoint = first
                DirectCast(entity, Line).EndPoint = second
            Else
                DirectCast(entity, DBText).Position = first
                DirectCast(entity, DBText).AlignmentPoint = second
            End If
            Return entity
        End Function

    End Module

End Namespace
