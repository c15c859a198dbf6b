Imports Autodesk.AutoCAD.DatabaseServices
Imports AutoCadUtilities

Public Class LoadTests
    Inherits SettingsReset

    <Fact>
    Public Sub NetloadRegistersTheFourCommandsAndSaysItIsLoaded()
        ' Drive.Open runs NETLOAD; LoadOutput holds what the first NETLOAD of the whole run wrote,
        ' which need not be this test's.
        Drive.Open()
        For Each name In {"SPINSERT", "SPCONVERT", "SPEDITPROPS", "SPSETTINGS"}
            Assert.Contains(name, AcadHost.CommandNames)
        Next
        Assert.Contains("SPINSERT, SPCONVERT, SPEDITPROPS, SPSETTINGS", Drive.LoadOutput)
    End Sub

    ''' <summary>Starts the host program as a user does, with its own home folder, and types the lines.</summary>
    Private Shared Function Session(home As String, drawing As String, ParamArray lines As String()) As String
        ' Starts the host program under mono as its own process, with the drawing as its argument
        ' and standard input and output redirected.
        Dim start As New Diagnostics.ProcessStartInfo("mono", """" & IO.Path.Combine(Drive.BinFolder, "acad.exe") & """ """ & drawing & """") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        ' The given folder becomes HOME and XDG_DATA_HOME is removed, so the process takes its
        ' user data folder from this HOME rather than from an inherited setting.
        start.EnvironmentVariables("HOME") = home
        start.EnvironmentVariables.Remove("XDG_DATA_HOME")
        Using host = Diagnostics.Process.Start(start)
            host.StandardInput.Write(String.Join(vbLf, lines) & vbLf)
            ' Closing input after the last line lets the host see end of input; reading all output
            ' before WaitForExit keeps a full output pipe from blocking the host.
            host.StandardInput.Close()
            Dim output = host.StandardOutput.ReadToEnd()
            host.WaitForExit()
            Return output
        End Using
    End Function

    <Fact>
    Public Sub SettingsSavedInOneSessionServeTheNext()
        Dim home = IO.Path.Combine(IO.Path.GetTempPath(), "spot-home-" & Guid.NewGuid().ToString("N"))
        Dim drawing = IO.Path.Combine(home, "marks.dxf")
        IO.Directory.CreateDirectory(home)
        ' The drawing holds one old hand-drawn mark, two crossing lines with the text "5", which
        ' SPCONVERT can turn into a marker.
        IO.File.WriteAllText(drawing, String.Join(vbLf, "0", "SECTION", "2", "ENTITIES") & vbLf & Drive.DxfMark(0, 0, "5") & "0" & vbLf & "ENDSEC" & vbLf & "0" & vbLf & "EOF" & vbLf)
        Dim load = "NETLOAD " & IO.Path.Combine(Drive.BinFolder, "App.dll")
        ' The first session only starts SPINSERT and ends it with an empty answer; the second,
        ' with the same HOME, is expected to convert the single mark.
        Session(home, drawing, load, "SPINSERT", "")
        Assert.Contains("1 spot elevations converted.", Session(home, drawing, load, "SPCONVERT", "ALL", ""))
        IO.Directory.Delete(home, True)
    End Sub
End Class

Public Class InsertTests
    Inherits SettingsReset

    <Fact>
    Public Sub SpinsertPlacesMarkersWithNameElevationAndRunningNumber()
        Drive.Open(Drive.DxfLine(0, 0, 10, 0, "0"))
        ' "Top,102.35" gives a name and an elevation; "98.5" gives an elevation alone.
        Drive.Run("SPINSERT", "10,20", "Top,102.35", "30,40", "98.5", "")
        Dim markers = Drive.Entities(Of BlockReference)()
        Assert.Equal(2, markers.Count)
        Dim top = markers(0)
        Assert.Equal("SPOTELEV", top.Name)
        Assert.Equal(10, top.Position.X, 6)
        Assert.Equal(20, top.Position.Y, 6)
        ' Markers are inserted at scale 0.5, and the name text takes height 0.5.
        Assert.Equal(0.5, top.ScaleFactors.X, 6)
        Assert.Equal("102.35m", Drive.Att(top, "ELEVATION").TextString)
        Assert.False(Drive.Att(top, "ELEVATION").Invisible)
        ' The attribute's Thickness carries the elevation as a number, 102.35, besides its text.
        Assert.Equal(102.35, Drive.Att(top, "ELEVATION").Thickness, 6)
        Assert.True(Drive.Att(top, "NUMBER").Invisible)
        ' The first number is not fixed, so each later number is checked against it plus one.
        Dim first = CInt(Drive.Att(top, "NUMBER").TextString)
        Assert.Equal((first + 1).ToString(), Drive.Att(markers(1), "NUMBER").TextString)
        Assert.Equal("98.5m", Drive.Att(markers(1), "ELEVATION").TextString)
        Dim name = Drive.Entities(Of DBText)().Single()
        Assert.Equal("Top", name.TextString)
        Assert.Equal(0.5, name.Height, 6)
        ' The name sits 0.6 above the marker: 20 + 0.6 = 20.6.
        Assert.Equal(20.6, name.AlignmentPoint.Y, 6)
        ' the running number goes on in the next SPINSERT
        Drive.Run("SPINSERT", "50,50", "7", "")
        Assert.Equal((first + 2).ToString(), Drive.Att(Drive.Entities(Of BlockReference)().Last(), "NUMBER").TextString)
    End Sub

    <Fact>
    Public Sub TypedAnswersGiveUnitsPrecisionAndNames()
        Drive.Open()
        ' "5'6"" is 5 feet and 6 inches, 5.5 ft; "Tree" and "a,b,3" are expected to give no
        ' elevation, 0m, and only "Tree" and "a" become names.
        Drive.Run("SPINSERT", "0,0", "12.5cm", "1,1", "5'6""", "2,2", "Tree", "3,3", "2.000", "4,4", "a,b,3", "")
        Dim elevations = Drive.Entities(Of BlockReference)().Select(Function(m) Drive.Att(m, "ELEVATION").TextString).ToArray()
        Assert.Equal({"12.5cm", "5.5'", "0m", "2.000m", "0m"}, elevations)
        Assert.Equal({"Tree", "a"}, Drive.Entities(Of DBText)().Select(Function(t) t.TextString).ToArray())
    End Sub

    <Fact>
    Public Sub ParseLengthReadsUnitsAndFeetInches()
        Dim length As Double, units As UnitsValue
        For Each c In {Tuple.Create("2.5m", 2.5, UnitsValue.Meters), Tuple.Create("40mm", 40.0, UnitsValue.Millimeters),
                       Tuple.Create("3dm", 3.0, UnitsValue.Decimeters), Tuple.Create("7in", 7.0, UnitsValue.Inches),
                       Tuple.Create("7""", 7.0, UnitsValue.Inches), Tuple.Create("3ft", 3.0, UnitsValue.Feet),
                       Tuple.Create("5'", 5.0, UnitsValue.Feet), Tuple.Create("4'3""", 4.25, UnitsValue.Feet),
                       Tuple.Create("abc", 0.0, UnitsValue.Undefined)}
            ' Each case gives a length and unit; "4'3"" is 4 + 3/12 = 4.25 ft, and text with no
            ' number gives 0 and Undefined.
            CadHelpers.ParseLength(c.Item1, length, units, False)
            Assert.Equal(c.Item2, length, 6)
            Assert.Equal(c.Item3, units)
        Next
        ' $INSUNITS 4 is millimetres in DXF.
        Drive.Open(insunits:=4)
        ' With True a bare number stays without a unit; with False it takes the drawing's
        ' millimetres.
        CadHelpers.ParseLength("12", length, units, True)
        Assert.Equal(UnitsValue.Undefined, units)
        CadHelpers.ParseLength("12", length, units, False)
        Assert.Equal(UnitsValue.Millimeters, units)
        My.MySettings.Default.DefaultUnit = "feet (ft)"
        ' Once DefaultUnit is set, a bare number takes that unit in place of the drawing's.
        CadHelpers.ParseLength("12", length, units, False)
        Assert.Equal(UnitsValue.Feet, units)
    End Sub

    <Fact>
    Public Sub ElevationTextRules()
        ' "%%p" is AutoCAD's plus-minus code, so a signed elevation is valid; a plain word or
        ' empty text is not.
        Assert.True(SelectionHelpers.IsValidElevation("%%p0.00"))
        Assert.True(SelectionHelpers.IsValidElevation("+5"))
        Assert.True(SelectionHelpers.IsValidElevation("-2.1"))
        Assert.False(SelectionHelpers.IsValidElevation("Tree"))
        Assert.False(SelectionHelpers.IsValidElevation(""))
        ' Gives a zero pattern with the text's own decimals, "0.00" for 102.35, and "" when there
        ' is no whole number part or no decimals.
        Assert.Equal("0.00", CadHelpers.NormalizeNumericSuffix("102.35"))
        Assert.Equal("0.000", CadHelpers.NormalizeNumericSuffix("1.250m"))
        Assert.Equal("", CadHelpers.NormalizeNumericSuffix("12"))
        Assert.Equal("", CadHelpers.NormalizeNumericSuffix(".5"))
    End Sub

    <Fact>
    Public Sub InsertDialogOkAppliesItsSettingsAndReopensForEachPoint()
        Drive.Open()
        Dim seen As New List(Of String)
        ' Declared first so the handler can arm itself again for the next dialog.
        Dim answer As Action(Of frmInsert) = Nothing
        answer = Sub(dialog)
                     seen.Add(dialog.NumberInput.Text & "|" & dialog.TextInput.Text)
                     If seen.Count = 1 Then
                         dialog.NumberInput.Text = "40"
                         dialog.TextInput.Text = "Well,7.5"
                         dialog.PrecisionComboBox.SelectedItem = "0.000"
                         dialog.UnitsComboBox.SelectedItem = "centimeters (cm)"
                         dialog.ShowUnitsCheckBox.Checked = False
                         ' The second dialog is armed before OK, so the command's next frmInsert
                         ' is answered by the same handler.
                         Drive.OnDialog(answer)
                     End If
                     dialog.OkButton.PerformClick()
                 End Sub
        Drive.OnDialog(answer)
        ' "s" after the first point brings up the dialog; the second dialog is expected to show
        ' number 41 and the text kept from the first.
        Drive.Run("SPINSERT", "0,0", "s", "5,5", "")
        Assert.Equal("41|Well,7.5", seen(1))
        Dim markers = Drive.Entities(Of BlockReference)()
        Assert.Equal({"40", "41"}, markers.Select(Function(m) Drive.Att(m, "NUMBER").TextString).ToArray())
        ' 7.5 is written with three decimals and no unit, as set in the dialog.
        Assert.Equal("7.500", Drive.Att(markers(0), "ELEVATION").TextString)
        Assert.Equal({"Well", "Well"}, Drive.Entities(Of DBText)().Select(Function(t) t.TextString).ToArray())
        Assert.False(My.MySettings.Default.ShowUnits)
        Assert.Equal("centimeters (cm)", My.MySettings.Default.DefaultUnit)
    End Sub

    <Fact>
    Public Sub InsertDialogCancelEndsWithoutSavingSettings()
        Drive.Open()
        ' Set in memory only; Reload below reads the stored value, which must not be the handler's
        ' "changed".
        My.MySettings.Default.DefaultUnit = "dm"
        Drive.OnDialog(Of frmInsert)(Sub(dialog)
                                         My.MySettings.Default.DefaultUnit = "changed"
                                         dialog.CancelButton.PerformClick()
                                     End Sub)
        ' After Cancel the command ends and no marker is made.
        Drive.Run("SPINSERT", "0,0", "S", "1,1", "5")
        Assert.Empty(Drive.Entities(Of BlockReference)())
        My.MySettings.Default.Reload()
        Assert.NotEqual("changed", My.MySettings.Default.DefaultUnit)
    End Sub

    <Fact>
    Public Sub MissingBlockFileIsReportedAndNothingInserted()
        Drive.Open()
        ' The block file is looked for in the folder above the bin folder; it is moved back in
        ' Finally so later tests find it.
        Dim file = IO.Path.Combine(IO.Path.GetDirectoryName(Drive.BinFolder), "SPOTELEV.dxf")
        IO.File.Move(file, file & ".away")
        Try
            Dim output = Drive.Run("SPINSERT", "0,0", "5", "1,1", "6", "")
            Assert.Contains("block file not found", output)
            Assert.Empty(Drive.Entities(Of BlockReference)())
        Finally
            IO.File.Move(file & ".away", file)
        End Try
    End Sub
End Class
