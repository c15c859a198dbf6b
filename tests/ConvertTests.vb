Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class ConvertTests
    Inherits SettingsReset

    Private Shared Function Markers() As List(Of BlockReference)
        Return Drive.Entities(Of BlockReference)()
    End Function

    <Fact>
    Public Sub SpconvertTurnsOldMarksIntoNumberedMarkers()
        Drive.Open(Drive.DxfMark(100, 100, "102.35") & Drive.DxfMark(200, 200, "%%p0.00") & Drive.DxfMark(300, 300) &
                   Drive.DxfText(400, 400, 3, "12.0", "OTHER") & Drive.DxfLine(500, 500, 510, 510))
        ' The answers go to the prompts in order: ALL at the selection prompt, then 10 as the
        ' first marker number.
        Dim output = Drive.Run("SPCONVERT", "ALL", "10")
        Assert.Contains(vbLf & "3 spot elevations converted. 1 of them have no elevation text.", output)
        Dim found = Markers()
        Assert.Equal({100.0, 200.0, 300.0}, found.Select(Function(m) m.Position.X).ToArray())
        Assert.All(found, Sub(m) Assert.Equal(1, m.ScaleFactors.X, 6))
        ' The numbers rise by one per marker, in order of X.
        Assert.Equal({"10", "11", "12"}, found.Select(Function(m) Drive.Att(m, "NUMBER").TextString).ToArray())
        Assert.All(found, Sub(m) Assert.True(Drive.Att(m, "NUMBER").Invisible))
        Assert.Equal({"102.35", "%%p0.00", "?"}, found.Select(Function(m) Drive.Att(m, "ELEVATION").TextString).ToArray())
        Assert.Equal({False, False, True}, found.Select(Function(m) Drive.Att(m, "ELEVATION").Invisible).ToArray())
        Assert.Equal(3, Drive.Att(found(0), "ELEVATION").Height, 6)
        ' The marker at x 100 gets its elevation text one unit to its right.
        Assert.Equal(101, Drive.Att(found(0), "ELEVATION").Position.X, 6)
        Assert.Equal({"TOPO", "TOPO", "TOPO"}, found.Select(Function(m) m.Layer).ToArray())
        Assert.Equal("12.0", Drive.Entities(Of DBText)().Single().TextString)
        Assert.Single(Drive.Entities(Of Line)())
        ' The new markers are left as the implied selection, in the same order as Markers returns
        ' them.
        Dim selected = Application.DocumentManager.MdiActiveDocument.Editor.SelectImplied().Value.GetObjectIds()
        Assert.Equal(found.Select(Function(m) m.ObjectId).ToArray(), selected)
        ' Enter at the number prompt keeps the running number
        Drive.Open(Drive.DxfMark(0, 0, "5"))
        Drive.Run("SPCONVERT", "ALL", "")
        ' 13 follows the 10, 11 and 12 handed out above, so the running number outlives opening a
        ' new drawing.
        Assert.Equal("13", Drive.Att(Markers().Single(), "NUMBER").TextString)
    End Sub

    <Fact>
    Public Sub NothingToConvertIsReported()
        Drive.Open(Drive.DxfLine(0, 0, 5, 0) & Drive.DxfText(1, 1, 3, "5"))
        Assert.Contains("No old spot elevations found.", Drive.Run("SPCONVERT", "ALL", "1"))
        ' An empty selection answer gives the stub's GetSelection an Error status, and the command
        ' reports the same message.
        Assert.Contains("No old spot elevations found.", Drive.Run("SPCONVERT", ""))
        Assert.Empty(Markers())
    End Sub

    <Fact>
    Public Sub PairsMustShareLayerLengthAngleAndMidpoint()
        ' Beside each 5-long horizontal line lies a second line: one on TOPO2, one 6 long, one at
        ' 45 degrees, one centred at x 302.7, and one 5 long spanning y -2.45 to 2.55.
        Drive.Open(Drive.DxfLine(0, 0, 5, 0) & Drive.DxfLine(2.5, -2.5, 2.5, 2.5, "TOPO2") &
                   Drive.DxfLine(100, 0, 105, 0) & Drive.DxfLine(102.5, -3, 102.5, 3) &
                   Drive.DxfLine(200, 0, 205, 0) & Drive.DxfLine(200.732, -1.768, 204.268, 1.768) &
                   Drive.DxfLine(300, 0, 305, 0) & Drive.DxfLine(302.7, -2.5, 302.7, 2.5) &
                   Drive.DxfLine(400, 0, 405, 0) & Drive.DxfLine(402.5, -2.45, 402.5, 2.55))
        My.MySettings.Default.TopoLayerName = "TOPO*"
        Drive.Run("SPCONVERT", "ALL", "")
        ' Only the last pair converts: a midpoint 0.05 off is accepted while the 0.2 off at x
        ' 302.7 is not, and 8 of the 10 lines remain.
        Assert.Equal({402.5}, Markers().Select(Function(m) m.Position.X).ToArray())
        Assert.Equal(8, Drive.Entities(Of Line)().Count)
    End Sub

    <Fact>
    Public Sub ZeroLengthLinesAreErased()
        Drive.Open(Drive.DxfLine(0, 0, 0, 0) & Drive.DxfLine(10, 10, 20, 10) & Drive.DxfLine(30, 30, 40, 30) & Drive.DxfLine(50, 50, 50, 50))
        Drive.Run("SPCONVERT", "ALL", "")
        ' Both zero-length lines are erased; the two parallel 10-long lines stay and make no
        ' marker.
        Assert.Equal(2, Drive.Entities(Of Line)().Count)
        Assert.Empty(Markers())
    End Sub

    <Fact>
    Public Sub NearestFittingElevationTextIsTaken()
        Drive.Open(Drive.DxfMark(0, 0) & Drive.DxfText(8, 8, 3, "1.5") & Drive.DxfText(2, 2, 3, "2.5") & Drive.DxfText(1, 1, 3, "abc") &
                   Drive.DxfText(1, 0, 1, "3.5") & Drive.DxfText(1, 1, 7, "4.5") & Drive.DxfText(30, 30, 3, "5.5"))
        Drive.Run("SPCONVERT", "ALL", "")
        ' The nearer texts are 1 high, 7 high or not a number, so the 3-high 2.5 at (2,2) beats
        ' 1.5 at (8,8).
        Assert.Equal("2.5", Drive.Att(Markers().Single(), "ELEVATION").TextString)
        ' Only the taken text is removed; the rest keep their creation order.
        Assert.Equal({"1.5", "abc", "3.5", "4.5", "5.5"}, Drive.Entities(Of DBText)().Select(Function(t) t.TextString).ToArray())
    End Sub

    <Fact>
    Public Sub TextOffTheTopoLayerIsNotTaken()
        Drive.Open(Drive.DxfMark(0, 0) & Drive.DxfText(1, 1, 3, "6.5", "OTHER"))
        Dim doc = Application.DocumentManager.MdiActiveDocument
        ' The stub editor reads standard input, so this line answers the selection prompt below.
        Console.SetIn(New IO.StringReader("ALL"))
        Dim everything = doc.Editor.GetSelection(New PromptSelectionOptions(), Nothing).Value
        Using tr = doc.Database.TransactionManager.StartTransaction()
            AutoCadUtilities.SelectionHelpers.Drawing = New JTBW_AutoCAD.AcadDrawing(doc.Database, tr)
            ' The first id comes from the mark, which is written first, and the helper is called
            ' directly with SelectionHelpers.Drawing on this transaction.
            Dim spot = SelleTra.Commands.CreateSpotBetweenLines(everything.GetObjectIds()(0), everything)
            ' The numeric 3-high text at (1,1) lies on OTHER, so no elevation is taken.
            Assert.Equal("?", spot.FindAttribute("Elevation").TextString)
        End Using
    End Sub
End Class
