Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports AutoCadUtilities

''' <summary>A licence of the test's own, so that a test can begin behind the licence check.</summary>
Public Class TestLicense
    Inherits FENROTOR_World.License

    Public Sub New()
        MyBase.New(New FENROTOR_World.LicenseOptions())
    End Sub

    Public Overrides Function CheckLicenseOrTrial(showDialog As Boolean, days As Integer, quiet As Boolean) As String
        Return AppStartup.GetStatusText()
    End Function

    Public Overrides Function Licensed(showDialog As Boolean, quiet As Boolean, checkOnly As Boolean) As String
        Return AppStartup.GetStatusText()
    End Function
End Class

Public Class EditTests
    Inherits SettingsReset

    Private Shared Function Markers() As List(Of BlockReference)
        Return Drive.Entities(Of BlockReference)()
    End Function

    Private Shared Function Column(dialog As frmSpotElv, name As String) As String()
        Return dialog.SpreadSheet.Rows.Cast(Of DataGridViewRow)().Select(Function(r) Convert.ToString(r.Cells(name).Value)).ToArray()
    End Function

    ''' <summary>Three markers numbered 1 to 3: 102.35 m with name A, 98.5 m, 12.5 cm.</summary>
    Private Shared Sub ThreeMarkers()
        Drive.Open()
        Drive.OnDialog(Of frmInsert)(Sub(d)
                                         d.NumberInput.Text = "1"
                                         d.TextInput.Text = "A,102.35"
                                         Drive.OnDialog(Of frmInsert)(Sub(d2)
                                                                          d2.TextInput.Text = "98.5"
                                                                          Drive.OnDialog(Of frmInsert)(Sub(d3)
                                                                                                           d3.TextInput.Text = "12.5cm"
                                                                                                           d3.OkButton.PerformClick()
                                                                                                       End Sub)
                                                                          d2.OkButton.PerformClick()
                                                                      End Sub)
                                         d.OkButton.PerformClick()
                                     End Sub)
        Drive.Run("SPINSERT", "10,10", "S", "20,20", "30,30", "")
    End Sub

    Private Shared Function Edit(action As Action(Of frmSpotElv)) As String
        Dim failure As Exception = Nothing
        Drive.OnDialog(Of frmSpotElv)(Sub(d)
                                          Try
                                              action(d)
                                          Catch ex As Exception
                                              failure = ex
                                              d.Close()
                                          End Try
                                      End Sub)
        Dim output = Drive.Run("SPEDITPROPS", "ALL")
        If failure IsNot Nothing Then Throw New Exception("in the dialog", failure)
        Return output
    End Function

    ''' <summary>The row of this number.</summary>
    Private Shared Function Row(dialog As frmSpotElv, number As String) As DataGridViewRow
        Return dialog.SpreadSheet.Rows.Cast(Of DataGridViewRow)().Single(Function(r) Convert.ToString(r.Cells("Number").Value) = number)
    End Function

    Private Shared Sub SelectRows(dialog As frmSpotElv, ParamArray numbers As String())
        dialog.SpreadSheet.ClearSelection()
        For Each number In numbers
            Row(dialog, number).Selected = True
        Next
    End Sub

    ''' <summary>Presses and releases the keys in the grid.</summary>
    Private Shared Sub Press(dialog As frmSpotElv, keys As Keys)
        Dim onKeyUp = GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        onKeyUp.Invoke(dialog.SpreadSheet, {New KeyEventArgs(keys)})
    End Sub

    ''' <summary>Types the text into the cell as a user does: begin the edit, type, end it.</summary>
    Private Shared Sub Type(dialog As frmSpotElv, cell As DataGridViewCell, text As String)
        dialog.SpreadSheet.CurrentCell = cell
        dialog.SpreadSheet.BeginEdit(True)
        dialog.SpreadSheet.EditingControl.Text = text
        dialog.SpreadSheet.EndEdit()
    End Sub

    <Fact>
    Public Sub SpeditpropsWritesTheDialogsChangesBackBehindTheLicenceCheck()
        ThreeMarkers()
        Dim saved = AppStartup.License
        AppStartup.License = New TestLicense()
        Try
            Dim output = Edit(Sub(d)
                                  Dim numbers = Column(d, "Number").Select(Function(n) CInt(n)).ToArray()
                                  Assert.True(numbers.SequenceEqual({1, 2, 3}) OrElse numbers.SequenceEqual({3, 2, 1}), "sorted by number")
                                  Assert.Equal("102.35", Row(d, "1").Cells("Elevation").Value)
                                  Assert.Equal("98.50", Row(d, "2").Cells("Elevation").Value)
                                  Assert.Equal({"m", "cm"}, {Row(d, "1").Cells("Units").Value, Row(d, "3").Cells("Units").Value})
                                  Assert.Equal("30.00", Row(d, "3").Cells("X").Value)
                                  Assert.False(d.cmdAct.Visible)
                                  SelectRows(d, "1")
                                  Drive.AnswerInputBox(d, "100")
                                  d.RenumButton.PerformClick()
                                  SelectRows(d, "100", "2")
                                  Drive.AnswerInputBox(d, "-0.5")
                                  d.AdjustDatumButton.PerformClick()
                                  Row(d, "3").Cells("Group").Value = "North"
                                  d.OkButton.PerformClick()
                              End Sub)
            Dim found = Markers()
            Assert.Equal({"100", "2", "3"}, found.Select(Function(m) Drive.Att(m, "NUMBER").TextString).ToArray())
            Assert.Equal({"101.85m", "98.00m", "12.50cm"}, found.Select(Function(m) Drive.Att(m, "ELEVATION").TextString).ToArray())
            Assert.Equal("North", Drive.Att(found(2), "GROUP").TextString)
            Assert.Equal(3, Application.DocumentManager.MdiActiveDocument.Editor.SelectImplied().Value.Count)
        Finally
            AppStartup.License = saved
        End Try
    End Sub
End Class
