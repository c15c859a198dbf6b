' Provides AutoCAD commands that insert, edit, configure and convert spot elevation blocks, plus a
' switch that locks block rotation through an overrule. Each command first checks the host
' version, then opens a transaction and stores a new AcadDrawing in SelectionHelpers.Drawing;
' insertSpot and CreateSpotBetweenLines work through that shared drawing and its transaction, so
' it must be set before they are called. SPINSERT places blocks at picked points, and SPCONVERT
' turns pairs of crossing lines with nearby elevation text into blocks. Both take label numbers
' from the shared nextNumber counter, so numbering carries on from one command to the next within
' the session.
Imports JTBW_AutoCAD
Imports AutoCadUtilities
Imports Text.Lookup
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace SelleTra
Public Class Commands
    
    ''' <summary>
    ''' Next label number to hand out. It is kept only in memory for the session, starts at 1, and
    ''' each new block takes the current value and then increments it.
    ''' </summary>
    Private Shared nextNumber As Int32 = 1
    
    ''' <summary>
    ''' Returns True only when the system variable read here parses as a number and that number is
    ''' at most maxversion. Only the first four characters are parsed, with the invariant culture.
    ''' For example, a value beginning "25.0" gives 25.0, which passes against 25.1, while "25.2"
    ''' fails; a Nothing value or an unparsable prefix returns False.
    ''' </summary>
    Public Shared Function ValidCadVersion(maxversion As Double) As Boolean
        Dim r = False
        Dim Version = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable(StringTable.GetString212())
        Dim v As Double
        If Version IsNot Nothing AndAlso Double.TryParse(Version.ToString.Substring(0, 4), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v) Then
            If v <= maxversion Then r = True 'validated as ok version
        End If
        Return r
    End Function
    
    Friend Shared Sub ApplyRotationLock()
        ' Each entry point in this class repeats this check and stops before touching the drawing
        ' when the reported version is above 25.1.
        Dim maxversion = 25.1
        If Not ValidCadVersion(maxversion) Then
            MessageBox.Show(StringTable.GetString213(), StringTable.GetString214(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' SelectionHelpers.Overrule holds the single registered instance, so repeated calls with
        ' the lock on do not register a second one. Overruling is switched on whenever the lock is
        ' on; switching the lock off removes only this overrule and leaves the global flag as it
        ' is.
        If My.Settings.LockRotation Then
            If SelectionHelpers.Overrule Is Nothing Then
                SelectionHelpers.Overrule = New KeepStraightOverrule
                Overrule.AddOverrule(RXObject.GetClass(GetType(BlockReference)), SelectionHelpers.Overrule, False)
                If ThisEditor() IsNot Nothing Then
                    ThisEditor.WriteMessage(StringTable.GetString215())
                End If
            End If
            Overrule.Overruling = True
        Else
            If SelectionHelpers.Overrule IsNot Nothing Then
                Try
                    Overrule.RemoveOverrule(RXObject.GetClass(GetType(BlockReference)), SelectionHelpers.Overrule)
                    ' The field is cleared only after removal succeeds; if RemoveOverrule throws,
                    ' the field stays set and a later call tries again. The Finally message prints
                    ' in both cases.
                    SelectionHelpers.Overrule = Nothing
                Catch ex As System.Exception

                Finally
                    If ThisEditor() IsNot Nothing Then
                        ThisEditor.WriteMessage(StringTable.GetString216())
                    End If
                End Try
            End If
        End If
    End Sub
    
    <CommandMethod("JTBWPLUGINS", "SPEDITPROPS", CommandFlags.Modal)> _
    Public Shared Sub SpotElevProperties()
        Dim maxversion = 25.1
        If Not ValidCadVersion(maxversion) Then
            MessageBox.Show(StringTable.GetString213(), StringTable.GetString214(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim dlog As New frmSpotElv()
        Dim tr As Transaction = NewTrans(Nothing) 'start transaction for selecting spot elevations to edit - done here rather than in select function so we can commit transaction before saving settings
        SelectionHelpers.Drawing = New AcadDrawing(ThisDatabase(), tr)
        Using tr
            Try
                dlog.SelectSpots()
                If dlog.OKClick Then
                    tr.Commit() 'commit changes
                End If
            Catch ex As System.Exception
                ThisEditor.WriteMessage(StringTable.GetString217())
            End Try
        End Using
        My.Settings.Save()
    End Sub
    
    <CommandMethod("JTBWPLUGINS", "SPSETTINGS", CommandFlags.Modal)> _
    Public Shared Sub SpotElvSettings()
        Dim maxversion = 25.1
        If Not ValidCadVersion(maxversion) Then
            MessageBox.Show(StringTable.GetString213(), StringTable.GetString214(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New frmSettings)
        Catch ex As System.Exception
            ThisEditor.WriteMessage(StringTable.GetString218())
        End Try
    End Sub
    
    <CommandMethod("JTBWPLUGINS", "SPINSERT", CommandFlags.Modal)> _
    Public Shared Sub SpotElevInsertPrompt()
        Dim maxversion = 25.1
        If Not ValidCadVersion(maxversion) Then
            MessageBox.Show(StringTable.GetString213(), StringTable.GetString214(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Try
            Dim lastunit = StringTable.GetString49()
            ' This short transaction only reads the dimension text size and is never committed.
            ' For example, a text size of 2.5 gives a block scale of 0.5.
            Dim tr As Transaction = NewTrans(Nothing)
            Dim scale As Double
            Using tr
                SelectionHelpers.Drawing = New AcadDrawing(ThisDatabase(), tr)
                scale = SelectionHelpers.Drawing.CurrentDimTextSize / 5
            End Using

            Dim pntoptions As New PromptPointOptions(StringTable.GetString219())
            Dim ppres As Autodesk.AutoCAD.EditorInput.PromptPointResult
            Dim dlog As frmInsert = Nothing
            Dim strprompt As New PromptStringOptions(StringTable.GetString49())
            Dim strres As Autodesk.AutoCAD.EditorInput.PromptResult = Nothing

            ' With AllowNone set, pressing Enter returns status None, which ends the loop through
            ' the status test below.
            pntoptions.AllowNone = True
            While True
                ppres = ThisEditor.GetPoint(pntoptions)
                If ppres.Status <> PromptStatus.OK Then Exit While
                If dlog Is Nothing Then
                    strprompt.Message = StringTable.GetString220() & nextNumber.ToString & StringTable.GetString221()
                    strres = ThisEditor.GetString(strprompt)
                End If
                ' The response is upper-cased before the comparison, so the keyword matches in any
                ' case. Once dlog exists, strres is no longer refreshed, so it still holds the
                ' keyword response that opened the dialog, and the exit test below keeps passing.
                If dlog IsNot Nothing OrElse strres.StringResult.ToUpper = StringTable.GetString222() Then 'user asked to change settings
                    dlog = New frmInsert
                    dlog.Open(nextNumber, lastunit)
                    Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dlog)
                    If dlog.DialogResult = DialogResult.OK Then
                        My.Settings.ShowUnits = dlog.ShowUnitsCheckBox.Checked
                        ' Val reads the leading number of the text, so "12" or "12abc" give 12,
                        ' while non-numeric text gives 0 and numbering restarts there.
                        nextNumber = CInt(Val(dlog.NumberInput.Text))
                        ' This combo choice stores the GetString49 value as the precision, which
                        ' insertSpot treats as a request to take the precision from each typed
                        ' elevation.
                        If dlog.PrecisionComboBox.Text = StringTable.GetString48() Then
                            SelectionHelpers.Precision = StringTable.GetString49()
                        Else
                            SelectionHelpers.Precision = dlog.PrecisionComboBox.Text
                        End If
                        If dlog.UnitsComboBox.Text Like StringTable.GetString223() Then
                            My.Settings.DefaultUnit = StringTable.GetString49()
                        Else
                            My.Settings.DefaultUnit = dlog.UnitsComboBox.Text
                        End If
                    Else
                        ' Exit Sub leaves the command at once, so the My.Settings.Save at the end
                        ' is skipped for a cancelled dialog.
                        Exit Sub 'user cancelled the settings dialog
                    End If
                End If
                'if esc was hit response is cancel, so that user can just press esc to finish
                If strres.Status <> PromptStatus.OK OrElse strres.StringResult.Trim = StringTable.GetString49() Then Exit While
                ' With the dialog in use, its text box supplies the name and elevation. A
                ' GetString49 value there is replaced with GetString34 before it is passed to
                ' insertSpot.
                If dlog IsNot Nothing Then
                    lastunit = dlog.TextInput.Text.Trim
                    If lastunit = StringTable.GetString49() Then lastunit = StringTable.GetString34()
                Else
                    lastunit = strres.StringResult.Trim
                End If
                ' Each point gets its own transaction, which is committed only after its block is
                ' inserted. A failed insert ends the loop without committing.
                tr = NewTrans(Nothing)
                Using tr
                    SelectionHelpers.Drawing = New AcadDrawing(ThisDatabase(), tr)
                    'get UCS before inserting
                    Dim matr As Matrix3d = ThisEditor.CurrentUserCoordinateSystem
                    Dim inspo As Point3d = ppres.Value
                    ' The picked point is in the current UCS; transforming it by the UCS matrix
                    ' gives the world coordinates the block is placed at.
                    inspo = inspo.TransformBy(matr)
                    If insertSpot(inspo, lastunit, scale) = False Then Exit While
                    tr.Commit()
                End Using
            End While
        Catch ex As System.Exception
            ThisEditor.WriteMessage(StringTable.GetString224() & ex.Message & StringTable.GetString225())
        End Try
        My.Settings.Save()
    End Sub
    
    ''' <summary>
    ''' Splits the input on the GetString226 separator. With two or more parts, the first is the
    ''' spot name and the second the elevation, and any further parts are ignored. A single part
    ''' counts as the elevation when SelectionHelpers.IsValidElevation accepts it, and as the name
    ''' otherwise. Returns False when the block could not be built, so the caller stops.
    ''' </summary>
    Public Shared Function insertSpot(inspo As Point3d, ByRef strRes As String, scale As Double) As Boolean
        Dim spotName, elevationText As String
        Dim parts As String() = Split(strRes.Trim, StringTable.GetString226())
        If parts.Length >= 2 Then
            spotName = parts(0).Trim
            elevationText = parts(1).Trim
        Else
            If SelectionHelpers.IsValidElevation(strRes) Then
                spotName = StringTable.GetString49()
                elevationText = strRes
            Else
                elevationText = StringTable.GetString49()
                spotName = strRes
            End If
        End If
        Dim spot As SpotElevationBlock
        Dim tr As Transaction = SelectionHelpers.Drawing.Transaction
        Dim btr As BlockTableRecord = SelectionHelpers.Drawing.CurSpace(OpenMode.ForRead)
        spot = New SpotElevationBlock(inspo, scale)
        Dim elevation As Double
        Dim units As UnitsValue
        ' When the block cannot be created, the shared transaction is disposed here and False is
        ' returned; the caller then leaves its loop without committing.
        If spot.Block Is Nothing Then
            ThisEditor.WriteMessage(StringTable.GetString227())
            tr.Dispose()
            Return False
        Else
            ' When the precision setting holds the GetString49 value, the precision is taken from
            ' the typed elevation text for this spot only, then restored before returning.
            Dim precisionFromText As Boolean = (SelectionHelpers.Precision = StringTable.GetString49())
            CadHelpers.ParseLength(elevationText, elevation, units, False)
            If precisionFromText Then
                SelectionHelpers.Precision = CadHelpers.NormalizeNumericSuffix(elevationText)
            End If
            spot.ApplyThickness(elevation, units, SelectionHelpers.Precision)
            ' The block takes the current counter value, and the counter moves on by one.
            spot.LabelNumber = nextNumber
            nextNumber = nextNumber + 1
            spot.Visibility = SpotElevationBlock.VisibilityState.Shown

            If spotName <> StringTable.GetString49() Then 'if elevation name not blank add to drawing
                'CREATE TEXT OBJECT AND ADD TO DRAWING
                Dim attref As AttributeReference
                ' The name text is base-centred 1.2 text heights above the point, with Z forced to
                ' 0. For example, an attribute height of 2.5 at (10,20) puts the text at (10,23).
                Dim txt As New DBText()
                attref = spot.FindAttribute(StringTable.GetString134(), Nothing)
                txt.Height = attref.Height
                txt.TextStyleId = attref.TextStyleId
                txt.Position = New Point3d(inspo.X, inspo.Y + txt.Height * 1.2, 0)
                txt.TextString = spotName
                txt.Justify = AttachmentPoint.BaseCenter
                txt.AlignmentPoint = New Point3d(inspo.X, inspo.Y + txt.Height * 1.2, 0)
                btr.AppendEntity(txt)
                tr.AddNewlyCreatedDBObject(txt, True)
            End If
            If precisionFromText Then SelectionHelpers.Precision = StringTable.GetString49()
            Return True
        End If

    End Function
    
    <CommandMethod("JTBWPLUGINS", "SPCONVERT", CommandFlags.Modal)> _
    Public Shared Sub SpotElevConvert()
        Dim maxversion = 25.1
        If Not ValidCadVersion(maxversion) Then
            MessageBox.Show(StringTable.GetString213(), StringTable.GetString214(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            Dim i As Int32 = 0
            Dim h As Int32 = 0
            Dim id As ObjectId()
            Dim notline As Boolean
            Dim tr As Transaction = NewTrans(Nothing)
            SelectionHelpers.Drawing = New AcadDrawing(ThisDatabase(), tr)
            Using tr
                Dim newspots As New Collection
                Dim sset As SelectionSet = SelectionHelpers.SelectTopoEntities()
                If sset IsNot Nothing Then
                    ' The array is sized for every selected object and trimmed to the i blocks
                    ' actually created after the scan.
                    ReDim id(sset.Count - 1)
                    For Each idn As ObjectId In sset.GetObjectIds
                        Dim spot As SpotElevationBlock
                        notline = False
                        spot = CreateSpotBetweenLines(idn, sset, notline)
                        If spot Is Nothing Then
                            ' A Nothing result with notline set means a matching line pair was
                            ' found but building the block failed, and the whole scan then stops.
                            ' A Nothing result without it just moves on to the next object.
                            If notline = True Then Exit For
                        Else
                            id(i) = spot.Block.ObjectId
                            newspots.Add(spot)
                            If spot.FindAttribute(StringTable.GetString134(), Nothing).Invisible Then h = h + 1
                            i = i + 1
                        End If
                    Next
                End If
                ReDim Preserve id(i - 1) 'remove empty part of array in case of blank spot elevations

                If i > 0 Then
                    ' Negative numbers are refused, and pressing Enter keeps the current counter.
                    ' For example, three new blocks with a start of 7 get labels 7, 8 and 9,
                    ' leaving the counter at 10.
                    Dim pintopt As New PromptIntegerOptions(StringTable.GetString228())
                    pintopt.AllowNegative = False
                    pintopt.AllowNone = True
                    pintopt.DefaultValue = nextNumber
                    Dim pintresult As PromptIntegerResult
                    pintresult = ThisEditor.GetInteger(pintopt)
                    If pintresult.Status = PromptStatus.OK Then
                        nextNumber = pintresult.Value
                    End If
                    For Each spot As SpotElevationBlock In newspots
                        spot.LabelNumber = nextNumber
                        nextNumber = nextNumber + 1
                    Next
                    ThisEditor.WriteMessage(StringTable.GetString161() & i.ToString & StringTable.GetString229())
                    ThisEditor.SetImpliedSelection(id)
                    If h > 0 Then ThisEditor.WriteMessage(h.ToString & StringTable.GetString230())
                Else
                    ' notline here reflects only the last object examined, and that picks which of
                    ' the two messages is shown.
                    If notline = True Then
                        ThisEditor.WriteMessage(StringTable.GetString231())
                    Else
                        ThisEditor.WriteMessage(StringTable.GetString232())
                    End If
                End If
                tr.Commit()
            End Using
        Catch ex As System.Exception
            ThisEditor.WriteMessage(StringTable.GetString233())
        End Try
    End Sub
    
    ''' <summary>
    ''' Treats the given entity and the next entity in database order as a candidate pair of marker
    ''' lines, then replaces a qualifying pair with a block. The pair qualifies when both entities
    ''' match the GetString234 type name, share a layer, have lengths within 10 percent of each
    ''' other, cross at close to a right angle, and have midpoints within 0.1 of each other. The
    ''' nearest matching elevation text on the topo layer becomes the block's attribute. Returns
    ''' Nothing whenever no block is built, and any exception is swallowed, leaving the return value
    ''' as it stood at that point.
    ''' </summary>
    Friend Shared Function CreateSpotBetweenLines(firstLineId As ObjectId, selection As SelectionSet, Optional ByRef notline As Boolean = False) As SpotElevationBlock
        Dim spotelev As SpotElevationBlock = Nothing
        Dim markSize As Double = 1
        Dim searchFactor As Int32 = 10
        Dim nearest As Double
        Try
            Dim ln1, ln2 As Line
            Dim att As AttributeReference = Nothing
            Dim ent As Entity = Nothing
            Dim id As ObjectId
            ln1 = Nothing
            ln2 = Nothing
            'first object is first line for well described elevation (ignoring the extension line)
            ent = firstLineId.GetObject(OpenMode.ForWrite)
            If ent.IsErased = False Then
                If TypeName(ent) = StringTable.GetString234() Then
                    ln1 = ent
                End If
            End If

            ' EntNext follows drawing database order, not the selection set, so the second line is
            ' whatever entity was created right after the first.
            id = Autodesk.AutoCAD.Internal.Utils.EntNext(ent.ObjectId)
            ent = id.GetObject(OpenMode.ForWrite)

            If ent.IsErased = False Then
                If TypeName(ent) = StringTable.GetString234() Then
                    ln2 = ent
                End If
            End If
            If ln1 Is Nothing Or ln2 Is Nothing Then
                'either this isn't a spot elevation or it is a small one with description too close to lines to read
                Exit Function
            End If
            'delete tiny lines from some old examples
            If ln1.Length = 0 Then
                ' A zero-length line is erased and no block is made; only the first of the two is
                ' checked when both are zero.
                ln1.Erase()
            ElseIf ln2.Length = 0 Then
                ln2.Erase()
            Else
                ' For example, lengths 5 and 5.3 give a ratio of about 0.94 and pass, while 5 and
                ' 6 give about 0.83 and fail.
                If ln1.Layer = ln2.Layer AndAlso ln1.Length / ln2.Length > 0.9 AndAlso ln1.Length / ln2.Length < 1.1 Then
                    Dim v1, v2 As Vector3d
                    Dim p1, p2 As Point3d
                    Dim txt As DBText = Nothing
                    Dim p As Point3d
                    v1 = ln1.StartPoint.GetVectorTo(ln1.EndPoint)
                    v2 = ln2.StartPoint.GetVectorTo(ln2.EndPoint)
                    ' markSize is a tenth of the combined length. For example, two lines of 5 give
                    ' markSize = 1, and markSize * searchFactor = 10.
                    markSize = (ln1.Length + ln2.Length) / 10
                    Dim angl = v1.GetAngleTo(v2)
                    ' Both midpoints are flattened to Z = 0, so the crossing and distance tests
                    ' work in plan view only.
                    p1 = ln1.StartPoint.Add(v1.DivideBy(2))
                    p2 = ln2.StartPoint.Add(v2.DivideBy(2))
                    p1 = New Point3d(p1.X, p1.Y, 0)
                    p2 = New Point3d(p2.X, p2.Y, 0)
                    Dim txtid As ObjectId
                    Dim dtxt As DBText = Nothing
                    Dim heightRatio As Double
                    Dim distance As Double
                    'search for the nearest text of fitting height that holds a valid elevation

                    For Each txtid In selection.GetObjectIds
                        Try
                            ' Every selected object is tried as text; objects that are not DBText
                            ' fail here and are passed over by the empty Catch.
                            txt = txtid.GetObject(OpenMode.ForWrite)
                            If txt.IsErased Then Continue For
                            p = New Point3d(txt.Position.X, txt.Position.Y, 0)
                            ' Text height must be in proportion to the mark. With markSize *
                            ' searchFactor = 10, a height between 2.75 and 6.5 passes.
                            heightRatio = (txt.Height * 2) / (markSize * searchFactor)
                            distance = p1.GetVectorTo(p).Length
                            ' The allowed distance grows with the text's height and length. For
                            ' example, with markSize 1, height 3 and a four-character string, the
                            ' limit is 10 + 3 × (1 + 1.6) = 17.8.
                            If heightRatio > 0.55 AndAlso heightRatio < 1.3 AndAlso distance < markSize * searchFactor + txt.Height * (1 + txt.TextString.Length * 0.4) AndAlso SelectionHelpers.IsValidElevation(txt.TextString) Then
                                If dtxt Is Nothing Then
                                    dtxt = txt
                                    nearest = distance
                                Else
                                    If nearest > distance Then
                                        nearest = distance
                                        dtxt = txt
                                    End If
                                End If
                            Else
                                txt = Nothing
                            End If
                        Catch ex As System.Exception
                        End Try
                    Next
                    txt = dtxt
                    ' The layer name is upper-cased before the Like test, so the stored topo layer
                    ' pattern must be written in upper case to match.
                    If txt IsNot Nothing AndAlso Not UCase(txt.Layer) Like My.Settings.TopoLayerName Then txt = Nothing 'spotelev text must be on topo layer
                    ' The absolute sine exceeds 0.95 only for angles between about 72 and 108
                    ' degrees. For example, 80 degrees gives 0.985 and passes, while 70 degrees
                    ' gives 0.94 and fails.
                    If Math.Abs(Math.Sin(angl)) > 0.95 Then
                        If p1.GetVectorTo(p2).Length < 0.1 Then
                            'NOW START REPLACING ONE SET OF OLD ENTITIES WITH A BLOCK
                            notline = True
                            ' The marker is scaled by markSize and takes the first line's layer and
                            ' colour.
                            spotelev = New SpotElevationBlock(p1, markSize)
                            spotelev.Block.Layer = ln1.Layer
                            spotelev.Block.Color = ln1.Color
                            If txt IsNot Nothing Then p = New Point3d(txt.Position.X, txt.Position.Y, 0)
                            att = spotelev.FindAttribute(StringTable.GetString134(), Nothing)
                            ' Without matching text, the attribute gets the GetString235 value.
                            ' With it, the attribute takes the text's position, string and height,
                            ' and the source text is erased.
                            If txt Is Nothing Then
                                att.TextString = StringTable.GetString235()
                            Else
                                att.Position = txt.Position
                                att.TextString = txt.TextString
                                att.Height = txt.Height
                                att.Invisible = False
                                txt.Erase()
                            End If
                            ' The second attribute is optional on the block; when present, it is
                            ' hidden and placed on the elevation text if one was found.
                            att = spotelev.FindAttribute(StringTable.GetString123(), Nothing)
                            If att IsNot Nothing Then
                                If txt IsNot Nothing Then
                                    att.Position = txt.Position
                                    att.Height = txt.Height
                                End If 'else leave empty
                                att.Invisible = True
                            End If
                            ' The two lines are erased only after the block replaces them, so a
                            ' pair that fails any test above stays in the drawing.
                            ln1.Erase()
                            ln2.Erase()
                        End If
                    End If
                End If
            End If
        Catch ex As System.Exception
        End Try
        Return spotelev
    End Function
    
End Class
End Namespace
