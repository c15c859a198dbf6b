Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports AutoCadUtilities

''' <summary>A licence of the test's own, so that a test can begin behind the licence check.</summary>
Public Class TestLicense
    Inherits FENROTOR_World.License

    ''' <summary>
    ''' Ignores all three arguments and answers with whatever AppStartup.GetStatusText returns, so
    ''' every trial check made while this licence is installed gets the same answer.
    ''' </summary>
    Public Overrides Function CheckLicenseOrTrial(showDialog As Boolean, days As Integer, quiet As Boolean) As String
        Return AppStartup.GetStatusText()
    End Function

    ''' <summary>
    ''' Like the trial check above, this answers from AppStartup.GetStatusText alone, whatever the
    ''' flags say.
    ''' </summary>
    Public Overrides Function Licensed(showDialog As Boolean, quiet As Boolean, checkOnly As Boolean) As String
        Return AppStartup.GetStatusText()
    End Function
End Class

''' <summary>
''' Inheriting SettingsReset means each test here starts from the default settings, because xUnit
''' builds a fresh instance per test, and the user's saved values are written back when xUnit
''' disposes it.
''' </summary>
Public Class EditTests
    Inherits SettingsReset

    ''' <summary>
    ''' The non-erased block references of the current space, in the order the space enumerates
    ''' them; tests that index the result by position expect that to be the order the markers were
    ''' made.
    ''' </summary>
    Private Shared Function Markers() As List(Of BlockReference)
        Return Drive.Entities(Of BlockReference)()
    End Function

    ''' <summary>
    ''' Reads one named column of every grid row as text, hidden rows included; Convert.ToString
    ''' turns an empty (Nothing) cell into "".
    ''' </summary>
    Private Shared Function Column(dialog As frmSpotElv, name As String) As String()
        Return dialog.SpreadSheet.Rows.Cast(Of DataGridViewRow)().Select(Function(r) Convert.ToString(r.Cells(name).Value)).ToArray()
    End Function

    ''' <summary>Three markers numbered 1 to 3: 102.35 m with name A, 98.5 m, 12.5 cm.</summary>
    Private Shared Sub ThreeMarkers()
        ' A fresh drawing each time, with the plug-in loaded by Drive.Open.
        Drive.Open()
        ' Each handler arms the watch for the next frmInsert before pressing OK, so the watch is
        ' already running when the command shows the following dialog; three nested handlers serve
        ' three points.
        Drive.OnDialog(Of frmInsert)(Sub(d)
                                         ' Only the first dialog gets a number; the second and
                                         ' third are expected to carry on as 2 and 3.
                                         d.NumberInput.Text = "1"
                                         ' The name comes before the comma and the elevation after
                                         ' it, so this gives marker 1 the name A and 102.35 in the
                                         ' default unit, metres.
                                         d.TextInput.Text = "A,102.35"
                                         Drive.OnDialog(Of frmInsert)(Sub(d2)
                                                                          d2.TextInput.Text = "98.5"
                                                                          Drive.OnDialog(Of frmInsert)(Sub(d3)
                                                                                                           ' The cm suffix makes this marker's unit centimetres
                                                                                                           ' rather than the default.
                                                                                                           d3.TextInput.Text = "12.5cm"
                                                                                                           d3.OkButton.PerformClick()
                                                                                                       End Sub)
                                                                          d2.OkButton.PerformClick()
                                                                      End Sub)
                                         d.OkButton.PerformClick()
                                     End Sub)
        ' Three points with "S" after the first, then an empty answer that ends the command; the
        ' third point, 30,30, is what the first edit test reads back as X "30.00".
        Drive.Run("SPINSERT", "10,10", "S", "20,20", "30,30", "")
    End Sub

    ''' <summary>
    ''' Runs SPEDITPROPS on all markers with the action working the frmSpotElv dialog inside its
    ''' message loop, and returns what the command wrote.
    ''' </summary>
    Private Shared Function Edit(action As Action(Of frmSpotElv)) As String
        Dim failure As Exception = Nothing
        ' A failed assertion inside the dialog would otherwise stay in the message loop, so it is
        ' caught here and kept.
        Drive.OnDialog(Of frmSpotElv)(Sub(d)
                                          Try
                                              action(d)
                                          Catch ex As Exception
                                              failure = ex
                                              ' Closing the dialog lets the modal command return,
                                              ' so Drive.Run does not wait for a dialog that
                                              ' nobody will press.
                                              d.Close()
                                          End Try
                                      End Sub)
        ' "ALL" answers the selection prompt, so every marker in the drawing becomes a row.
        Dim output = Drive.Run("SPEDITPROPS", "ALL")
        ' The exception from the dialog is thrown again only after Run has returned and the
        ' console is restored, wrapped so its own stack is kept as the inner exception.
        If failure IsNot Nothing Then Throw New Exception("in the dialog", failure)
        Return output
    End Function

    ''' <summary>Edit, begun behind the licence check with a licence of the test's own.</summary>
    Private Shared Function EditLicensed(action As Action(Of frmSpotElv)) As String
        ' The original licence is kept so the Finally below can put it back even when the edit
        ' throws, and later tests see the unchanged licence.
        Dim saved = AppStartup.License
        AppStartup.License = New TestLicense()
        Try
            Return Edit(action)
        Finally
            AppStartup.License = saved
        End Try
    End Function

    ''' <summary>The row of this number.</summary>
    Private Shared Function Row(dialog As frmSpotElv, number As String) As DataGridViewRow
        ' Matches on the Number cell's text; Single makes the test fail here when no row or more
        ' than one row has that number.
        Return dialog.SpreadSheet.Rows.Cast(Of DataGridViewRow)().Single(Function(r) Convert.ToString(r.Cells("Number").Value) = number)
    End Function

    Private Shared Sub SelectRows(dialog As frmSpotElv, ParamArray numbers As String())
        ' Clearing first means exactly the named rows end up selected.
        dialog.SpreadSheet.ClearSelection()
        For Each number In numbers
            Row(dialog, number).Selected = True
        Next
    End Sub

    ''' <summary>Presses and releases the keys in the grid.</summary>
    Private Shared Sub Press(dialog As frmSpotElv, keys As Keys)
        ' OnKeyUp is Protected on Control, so it is reached through reflection and called on the
        ' grid itself; only the key-up path runs, which is where the grid's key handling is
        ' expected to respond.
        Dim onKeyUp = GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        onKeyUp.Invoke(dialog.SpreadSheet, {New KeyEventArgs(keys)})
    End Sub

    ''' <summary>Types the text into the cell as a user does: begin the edit, type, end it.</summary>
    Private Shared Sub Type(dialog As frmSpotElv, cell As DataGridViewCell, text As String)
        ' BeginEdit works on the current cell, so the cell is made current first.
        dialog.SpreadSheet.CurrentCell = cell
        dialog.SpreadSheet.BeginEdit(True)
        ' EditingControl exists only while an edit is open; committing with EndEdit sends the text
        ' through the grid's own parsing and validation, unlike setting Cell.Value directly as
        ' some tests do.
        dialog.SpreadSheet.EditingControl.Text = text
        dialog.SpreadSheet.EndEdit()
    End Sub

    <Fact>
    Public Sub SpeditpropsWritesTheDialogsChangesBackBehindTheLicenceCheck()
        ThreeMarkers()
        EditLicensed(Sub(d)
            ' Either sort direction is accepted; only the order by number is checked.
            Dim numbers = Column(d, "Number").Select(Function(n) CInt(n)).ToArray()
            Assert.True(numbers.SequenceEqual({1, 2, 3}) OrElse numbers.SequenceEqual({3, 2, 1}), "sorted by number")
            Assert.Equal("102.35", Row(d, "1").Cells("Elevation").Value)
            ' 98.5 is shown with two decimals, the default precision.
            Assert.Equal("98.50", Row(d, "2").Cells("Elevation").Value)
            Assert.Equal({"m", "cm"}, {Row(d, "1").Cells("Units").Value, Row(d, "3").Cells("Units").Value})
            Assert.Equal("30.00", Row(d, "3").Cells("X").Value)
            ' With the test's licence in place the activation button stays hidden.
            Assert.False(d.cmdAct.Visible)
            SelectRows(d, "1")
            ' The input box is modal and blocks the Renum click until answered, so it is armed
            ' first; passing the grid dialog keeps the watch from matching that dialog instead.
            Drive.AnswerInputBox(d, "100")
            d.RenumButton.PerformClick()
            ' The row that was number 1 is now found as 100.
            SelectRows(d, "100", "2")
            ' Shifting the datum by -0.5 turns 102.35 into 101.85 and 98.5 into 98.00; row 3 is
            ' not selected and keeps 12.50cm.
            Drive.AnswerInputBox(d, "-0.5")
            d.AdjustDatumButton.PerformClick()
            Row(d, "3").Cells("Group").Value = "North"
            d.OkButton.PerformClick()
        End Sub)
        Dim found = Markers()
        Assert.Equal({"100", "2", "3"}, found.Select(Function(m) Drive.Att(m, "NUMBER").TextString).ToArray())
        Assert.Equal({"101.85m", "98.00m", "12.50cm"}, found.Select(Function(m) Drive.Att(m, "ELEVATION").TextString).ToArray())
        Assert.Equal("North", Drive.Att(found(2), "GROUP").TextString)
        ' After OK the command is expected to leave all three markers as the implied (pickfirst)
        ' selection.
        Assert.Equal(3, Application.DocumentManager.MdiActiveDocument.Editor.SelectImplied().Value.Count)
    End Sub

    <Fact>
    Public Sub OkIsRefusedWithoutALicenceAndCancelWritesNothing()
        ThreeMarkers()
        Edit(Sub(d)
                 ' The tests' own licence is not installed here, so the activation button shows,
                 ' and pressing it leaves it showing.
                 Assert.True(d.cmdAct.Visible)
                 d.cmdAct.PerformClick()
                 Assert.True(d.cmdAct.Visible)
                 SelectRows(d, "1")
                 Drive.AnswerInputBox(d, "100")
                 d.RenumButton.PerformClick()
                 ' Without a licence OK must be refused: the dialog stays open and OKClick stays
                 ' False.
                 d.OkButton.PerformClick()
                 Assert.True(d.Visible)
                 Assert.False(d.OKClick)
                 d.CancelButton.PerformClick()
             End Sub)
        ' Cancel wrote nothing back: the renumbering to 100 is lost and the numbers are still 1 to
        ' 3.
        Assert.Equal({"1", "2", "3"}, Markers().Select(Function(m) Drive.Att(m, "NUMBER").TextString).ToArray())
    End Sub

    <Fact>
    Public Sub ElevationsKeepTheirDecimalsWhereTheDecimalSeparatorIsAComma()
        Drive.Open()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE writes decimals with a comma; the old culture is put back in Finally, before the
        ' assertion, so the change never reaches other tests.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Drive.Run("SPINSERT", "10,10", "102.35", "")
            EditLicensed(Sub(d)
                Dim cell = d.SpreadSheet.Rows(0).Cells("Elevation")
                ' Typing the cell's own text back sends it through the grid's parsing under the
                ' comma culture, and the written attribute must still read 102.35.
                Type(d, cell, CStr(cell.Value))
                d.OkButton.PerformClick()
            End Sub)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Equal("102.35m", Drive.Att(Markers().Single(), "ELEVATION").TextString)
    End Sub

    <Fact>
    Public Sub AMarkerWithoutAnElevationAttributeIsStillWritten()
        ' A SPOTELEV reference with no attributes at all; the dialog is still expected to list it
        ' as a row.
        Drive.AddEmptyBlock(Drive.Open(), "SPOTELEV", New Autodesk.AutoCAD.Geometry.Point3d(10, 0, 0))
        Dim output = EditLicensed(Sub(d)
            Type(d, d.SpreadSheet.Rows(0).Cells("X"), "45")
            d.OkButton.PerformClick()
        End Sub)
        ' Changing only X must write the marker without the "could not be written" message, even
        ' though it has no ELEVATION attribute.
        Assert.DoesNotContain("could not be written", output)
        Assert.Equal(45, Markers().Single().Position.X, 6)
    End Sub

    <Fact>
    Public Sub FiltersShowRowsByNumberListGroupAndColour()
        ThreeMarkers()
        Edit(Sub(d)
                 ' After these edits the numbers are 1, 4 and 25; 1 is in group North, 4 in south,
                 ' 25 has no group and colour 5.
                 Row(d, "2").Cells("Number").Value = "4"
                 Row(d, "3").Cells("Number").Value = "25"
                 Row(d, "1").Cells("Group").Value = "North"
                 Row(d, "4").Cells("Group").Value = "south"
                 Row(d, "25").Cells("Color").Value = "5"
                 Dim visible = Function(filter As TextBox, text As String) As String()
                                   ' All three filters are cleared before one is set, so each call
                                   ' checks one filter alone.
                                   d.FilterNumber.Text = "" : d.FilterGroup.Text = "" : d.txFilterColor.Text = ""
                                   filter.Text = text
                                   ' ValidateChildren raises validation on the form's controls,
                                   ' the point at which the filter is expected to take effect.
                                   d.ValidateChildren()
                                   Return d.SpreadSheet.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Visible).Select(Function(r) CStr(r.Cells("Number").Value)).OrderBy(Function(n) CInt(n)).ToArray()
                               End Function
                 ' A list of numbers and ranges: 3-5 takes in 4, so rows 1 and 4 show and 25 is
                 ' hidden.
                 Assert.Equal({"1", "4"}, visible(d.FilterNumber, "1, 3-5"))
                 Assert.Equal({"25"}, visible(d.FilterNumber, "2*"))
                 ' The test expects "7," to show all three rows, although none is numbered 7.
                 Assert.Equal({"1", "4", "25"}, visible(d.FilterNumber, "7,"))
                 ' Group matching ignores case here: "S*" finds "south".
                 Assert.Equal({"4"}, visible(d.FilterGroup, "S*"))
                 Assert.Equal({"1", "4"}, visible(d.FilterGroup, "north,south"))
                 Assert.Equal({"25"}, visible(d.txFilterColor, "5"))
                 ' 256 is AutoCAD's ByLayer index, the colour of the two rows not set to 5.
                 Assert.Equal({"1", "4"}, visible(d.txFilterColor, "256"))
                 ' These counts are left from the last filter: one row hidden of three.
                 Assert.Equal("1", d.lbHidden.Text)
                 Assert.Equal("3", d.lbTotal.Text)
                 d.CancelButton.PerformClick()
             End Sub)
    End Sub

    <Fact>
    Public Sub CellEditsColourTextsCopyDownDeleteAndUndo()
        ThreeMarkers()
        EditLicensed(Sub(d)
            ' Colour text is normalised: "bylayer" is shown as "ByLayer" and the short "bb" as
            ' "ByBlock".
            Type(d, Row(d, "1").Cells("Color"), "bylayer")
            Assert.Equal("ByLayer", Row(d, "1").Cells("Color").Value)
            Type(d, Row(d, "2").Cells("Color"), "bb")
            Assert.Equal("ByBlock", Row(d, "2").Cells("Color").Value)
            ' An index above the colour range is not kept as typed; the test expects 300 to come
            ' back as 43.
            Type(d, Row(d, "3").Cells("Color"), "300")
            Assert.Equal("43", Row(d, "3").Cells("Color").Value)
            Type(d, Row(d, "3").Cells("Elevation"), "12.75cm")
            ' The cell's Tag holds the parsed number, 12.75, apart from the text shown.
            Assert.Equal(12.75, Row(d, "3").Cells("Elevation").Tag)
            d.SpreadSheet.CurrentCell = Row(d, "2").Cells("Color")
            ' The colour dialog opens over the grid dialog, which is passed so that only the
            ' colour dialog is matched.
            Drive.OnDialog(Of Autodesk.AutoCAD.Windows.ColorDialog)(Sub(c)
                                                                        c.IndexInput.Value = 5
                                                                        c.OkButton.PerformClick()
                                                                    End Sub, d)
            ' The chosen colour goes to the current cell, row 2's colour.
            d.mnuSelectColor.PerformClick()
            Assert.Equal("5", Row(d, "2").Cells("Color").Value)
            d.SpreadSheet.ClearSelection()
            Row(d, "1").Cells("Y").Selected = True
            Row(d, "2").Cells("Y").Selected = True
            ' Ctrl+D copies down: with the Y cells of rows 1 and 2 selected, row 2 takes row 1's
            ' value, compared here through the Tags.
            Press(d, Keys.Control Or Keys.D)
            Assert.Equal(CDbl(Row(d, "1").Cells("Y").Tag), CDbl(Row(d, "2").Cells("Y").Tag))
            d.SpreadSheet.ClearSelection()
            Row(d, "1").Cells("Group").Value = "North"
            Row(d, "1").Cells("Group").Selected = True
            ' Delete on a single cell clears it rather than removing the row.
            Press(d, Keys.Delete)
            Assert.Equal("", Row(d, "1").Cells("Group").Value)
            SelectRows(d, "2")
            ' Delete with the whole row selected hides the row and counts it as deleted; the undo
            ' after it brings the row back and the count to 0.
            Press(d, Keys.Delete)
            Assert.False(Row(d, "2").Visible)
            Assert.Equal("1", d.lbDeleted.Text)
            d.mnuUndo.PerformClick()
            Assert.True(Row(d, "2").Visible)
            Assert.Equal("0", d.lbDeleted.Text)
            SelectRows(d, "3")
            Press(d, Keys.Delete)
            ' Row 3 is deleted when OK is pressed, so only two markers remain: ByLayer (256) and
            ' colour 5, sharing the same Y.
            d.OkButton.PerformClick()
        End Sub)
        Dim found = Markers()
        Assert.Equal({256, 5}, found.Select(Function(m) m.ColorIndex).ToArray())
        Assert.Equal(found(0).Position.Y, found(1).Position.Y, 6)
    End Sub

    <Fact>
    Public Sub UnitsPrecisionAndDisplayAreWrittenOnOk()
        ThreeMarkers()
        EditLicensed(Sub(d)
            SelectRows(d, "1")
            ' With row 1 selected the unit change converts that row: 102.35 m becomes 10235.00 cm.
            d.cbUnits.SelectedItem = "centimeters (cm)"
            Assert.Equal("10235.00", Row(d, "1").Cells("Elevation").Value)
            Assert.Equal("cm", Row(d, "1").Cells("Units").Value)
            ' The precision applies to every row's display: row 2 now shows 98.500.
            d.cbPrecision.SelectedItem = "0.000"
            Assert.Equal("98.500", Row(d, "2").Cells("Elevation").Value)
            ' With this display choice and units hidden, the written texts have three decimals and
            ' no unit, the elevation attribute is invisible and the number visible.
            d.cbDisplay.SelectedIndex = 1
            d.chShowUnits.CheckState = CheckState.Unchecked
            d.OkButton.PerformClick()
        End Sub)
        Dim found = Markers()
        Assert.Equal({"10235.000", "98.500", "12.500"}, found.Select(Function(m) Drive.Att(m, "ELEVATION").TextString).ToArray())
        Assert.All(found, Sub(m) Assert.True(Drive.Att(m, "ELEVATION").Invisible))
        Assert.All(found, Sub(m) Assert.False(Drive.Att(m, "NUMBER").Invisible))
        Assert.False(My.MySettings.Default.ShowUnits)
    End Sub

    <Fact>
    Public Sub AUnitPickedInARowsUnitsCellConvertsThatRowAtOnce()
        ThreeMarkers()
        EditLicensed(Sub(d)
            Dim pickCentimetres = Sub()
                                      d.SpreadSheet.CurrentCell = Row(d, "1").Cells("Units")
                                      ' The Units cell edits through a ComboBox; moving the
                                      ' current cell away afterwards commits the pick.
                                      d.SpreadSheet.BeginEdit(True)
                                      DirectCast(d.SpreadSheet.EditingControl, ComboBox).SelectedItem = "cm"
                                      d.SpreadSheet.CurrentCell = Row(d, "1").Cells("X")
                                  End Sub
            pickCentimetres()
            ' Only the row being edited converts: row 2 stays 98.50.
            Assert.Equal({"10235.00", "98.50"}, {Row(d, "1").Cells("Elevation").Value, Row(d, "2").Cells("Elevation").Value})
            d.mnuUndo.PerformClick()
            ' One undo restores both the elevation and the unit of the row.
            Assert.Equal({"102.35", "m"}, {Row(d, "1").Cells("Elevation").Value, Row(d, "1").Cells("Units").Value})
            pickCentimetres()
            d.OkButton.PerformClick()
        End Sub)
        Assert.Equal({"10235.00cm", "98.50m", "12.50cm"}, Markers().Select(Function(m) Drive.Att(m, "ELEVATION").TextString).ToArray())
    End Sub

    <Fact>
    Public Sub CopyPasteAndZoom()
        ThreeMarkers()
        Dim reported = False
        Dim output = EditLicensed(Sub(d)
            SelectRows(d, "1")
            ' Zooming on marker 1 at 10,10 is expected to report the window from 3,3 to 17,17.
            d.mnuZoom.PerformClick()
            d.mnuCopy.PerformClick()
            Dim lines = Clipboard.GetText().Split({vbCrLf}, StringSplitOptions.None)
            Assert.Equal("Number" & vbTab & "Elevation" & vbTab & "Units" & vbTab & "X" & vbTab & "Y" & vbTab & "Group" & vbTab & "Color" & vbTab & "Scale", lines(0))
            ' Existing markers copy with scale 0.50 and colour ByLayer; the empty Group field
            ' leaves two tabs together.
            Assert.Contains("1" & vbTab & "102.35" & vbTab & "m" & vbTab & "10.00" & vbTab & "10.00" & vbTab & vbTab & "ByLayer" & vbTab & "0.50", lines)
            ' The first line has all eight fields; the second has none of them and is expected to
            ' be reported in a message box, not pasted.
            Clipboard.SetText("7" & vbTab & "1.5" & vbTab & "cm" & vbTab & "40" & vbTab & "50" & vbTab & "New" & vbTab & "3" & vbTab & "1" & vbCrLf & "no number here")
            Drive.OnDialog(Of Form)(Sub(box)
                                        reported = True
                                        box.Close()
                                    End Sub, d)
            d.mnuPaste.PerformClick()
            ' Only the good line becomes a new row.
            Assert.Equal("1", d.lbNew.Text)
            d.OkButton.PerformClick()
        End Sub)
        Assert.Contains("Zoom window: (3,3) - (17,17)", output)
        Assert.Contains(vbLf & "1 new spot elevations created.", output)
        Assert.True(reported, "the line that could not be pasted is reported")
        Dim pasted = Markers().Last()
        Assert.Equal({40.0, 50.0}, {pasted.Position.X, pasted.Position.Y})
        ' The pasted elevation is written with two decimals and its unit, so 1.5 in cm becomes
        ' "1.50cm".
        Assert.Equal({"7", "1.50cm", "New"}, {"NUMBER", "ELEVATION", "GROUP"}.Select(Function(t) Drive.Att(pasted, t).TextString).ToArray())
        Assert.Equal(3, pasted.ColorIndex)
    End Sub

    <Fact>
    Public Sub RowsPastedIntoAnEmptyDialogGetDefaultsAndTakeEdits()
        Drive.Open()
        Dim reported = False
        EditLicensed(Sub(d)
            ' six fields: no colour and scale; four fields: too few
            Clipboard.SetText("9" & vbTab & "3" & vbTab & "m" & vbTab & "70" & vbTab & "80" & vbTab & "Six" & vbCrLf & "8" & vbTab & "2" & vbTab & "m" & vbTab & "60")
            Drive.OnDialog(Of Form)(Sub(box)
                                        reported = True
                                        box.Close()
                                    End Sub, d)
            d.mnuPaste.PerformClick()
            ' The pasted row takes an edit like any other: X 45 replaces the pasted 70 on writing.
            Type(d, Row(d, "9").Cells("X"), "45")
            d.OkButton.PerformClick()
        End Sub)
        Assert.True(reported, "the line of four fields is reported")
        Dim pasted = Markers().Single()
        Assert.Equal({45.0, 80.0}, {pasted.Position.X, pasted.Position.Y})
        ' The missing fields get defaults: ByLayer (256) and scale 1.
        Assert.Equal(256, pasted.ColorIndex)
        Assert.Equal(1, pasted.ScaleFactors.X, 6)
    End Sub
End Class
