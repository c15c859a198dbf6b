Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports CoreApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class RotationTests
    Inherits SettingsReset

    ''' <summary>
    ''' Single throws unless exactly one SPOTELEV reference exists, so each call also checks that no
    ''' command has duplicated or removed the marker.
    ''' </summary>
    Private Shared Function Marker() As BlockReference
        Return Drive.Entities(Of BlockReference)().Single(Function(b) b.Name = "SPOTELEV")
    End Function

    ''' <summary>
    ''' The handler is registered before SPSETTINGS runs. It first checks that the form opens with
    ''' the saved layer and lock values, then enters the new ones and presses OK or Cancel. The
    ''' command's output text is returned so that callers can check the lock message.
    ''' </summary>
    Private Shared Function Settings(layer As String, lockRotation As Boolean, Optional ok As Boolean = True) As String
        Drive.OnDialog(Of frmSettings)(Sub(dialog)
                                           Assert.Equal(My.MySettings.Default.TopoLayerName, dialog.LayerTextBox.Text)
                                           Assert.Equal(My.MySettings.Default.LockRotation, dialog.LockRotationCheckBox.Checked)
                                           dialog.LayerTextBox.Text = layer
                                           dialog.LockRotationCheckBox.Checked = lockRotation
                                           If ok Then dialog.OkButton.PerformClick() Else dialog.CancelButton.PerformClick()
                                       End Sub)
        Return Drive.Run("SPSETTINGS")
    End Function

    <Fact>
    Public Sub RotateKeepsMarkersUprightUntilTheLockIsTurnedOff()
        Drive.Open(Drive.DxfLine(0, 0, 10, 0, "0"))
        Drive.Run("SPINSERT", "10,10", "5", "")
        ' Rotating 90 degrees about the origin moves the marker from (10,10) to (-10,10) and the
        ' line's end from (10,0) to (0,10). With the lock on, the marker keeps rotation 0 and its
        ' 0.5 scale.
        Drive.Run("ROTATE", "ALL", "0,0", "90")
        Assert.Equal(New Point3d(-10, 10, 0).ToString(), Marker().Position.ToString())
        Assert.Equal(0, Marker().Rotation)
        Assert.Equal(0.5, Marker().ScaleFactors.X, 6)
        Assert.Equal(New Point3d(0, 10, 0).ToString(), Drive.Entities(Of Line)().Single().EndPoint.ToString())
        ' The Finally turns the lock back on with layer TOPO even if an assertion fails, so the
        ' later steps run locked.
        Try
            Assert.Contains("rotation lock is off.", Settings("SURVEY", False))
            Assert.Equal("SURVEY", My.MySettings.Default.TopoLayerName)
            ' With the lock off, the marker follows the turn: (-10,10) goes to (-10,-10) and its
            ' rotation becomes pi/2.
            Drive.Run("ROTATE", "ALL", "0,0", "90")
            Assert.Equal(New Point3d(-10, -10, 0).ToString(), Marker().Position.ToString())
            Assert.Equal(Math.PI / 2, Marker().Rotation, 6)
        Finally
            Assert.Contains("rotation lock is on.", Settings("TOPO", True))
        End Try
        ' a marker turned while unlocked comes back upright on the next move
        Drive.Run("ROTATE", "ALL", "0,0", "-90")
        Assert.Equal(New Point3d(-10, 10, 0).ToString(), Marker().Position.ToString())
        ' A tolerance is needed here because turning back by -90 leaves floating-point residue in
        ' the angle.
        Assert.Equal(0, Marker().Rotation, 9)
    End Sub

    <Fact>
    Public Sub SettingsCancelSavesNothing()
        Drive.Open()
        Assert.DoesNotContain("rotation lock", Settings("OTHER", False, ok:=False))
        ' Reload rereads the stored values, so the checks see what Cancel actually saved, not just
        ' in-memory state.
        My.MySettings.Default.Reload()
        Assert.Equal("TOPO", My.MySettings.Default.TopoLayerName)
        Assert.True(My.MySettings.Default.LockRotation)
    End Sub

    <Fact>
    Public Sub OverruleKeepsScaleAndDisplacementAndLeavesOtherBlocks()
        Dim db = Drive.Open()
        Drive.Run("SPINSERT", "10,0", "5", "")
        Dim other = Drive.AddEmptyBlock(db, "OTHER", New Point3d(10, 0, 0))
        Using tr = db.TransactionManager.StartTransaction()
            ' Applied to (10,0), the rotation gives (0,10) and doubling gives (0,20). Both steps
            ' are about the origin, so their order does not change the result.
            Dim turnAndDouble = Matrix3d.Scaling(2, Point3d.Origin) * Matrix3d.Rotation(Math.PI / 2, Vector3d.ZAxis, Point3d.Origin)
            Marker().TransformBy(turnAndDouble)
            other.TransformBy(turnAndDouble)
            tr.Commit()
        End Using
        Assert.Equal(New Point3d(0, 20, 0).ToString(), Marker().Position.ToString())
        ' The scale doubles from the 0.5 the insert gives to 1, while the rotation is still
        ' stripped.
        Assert.Equal(1, Marker().ScaleFactors.X, 6)
        Assert.Equal(0, Marker().Rotation)
        ' OTHER is not SPOTELEV, so it takes the full transform, turn included.
        Assert.Equal(New Point3d(0, 20, 0).ToString(), other.Position.ToString())
        Assert.Equal(Math.PI / 2, other.Rotation, 6)
    End Sub

    <Fact>
    Public Sub CommandsRunOnlyOnSupportedVersions()
        Drive.Open()
        Try
            CoreApp.SetSystemVariable("ACADVER", "24.3s (LMS Tech)")
            ' A version below 25.1 and 25.1 itself both pass, so 25.1 is an inclusive upper bound.
            Assert.True(SelleTra.Commands.ValidCadVersion(25.1))
            CoreApp.SetSystemVariable("ACADVER", "25.1s (LMS Tech)")
            Assert.True(SelleTra.Commands.ValidCadVersion(25.1))
            ' the version reads the same where the decimal separator is a comma
            Dim culture = Threading.Thread.CurrentThread.CurrentCulture
            ' de-DE uses a comma as its decimal separator; the Finally restores the thread's
            ' culture.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Try
                Assert.True(SelleTra.Commands.ValidCadVersion(25.1))
            Finally
                Threading.Thread.CurrentThread.CurrentCulture = culture
            End Try
            CoreApp.SetSystemVariable("ACADVER", "26.0s (LMS Tech)")
            Assert.False(SelleTra.Commands.ValidCadVersion(25.1))
            Dim shown = False
            ' The handler closes whatever form SPINSERT shows on an unsupported version, and the
            ' following checks confirm nothing was inserted.
            Drive.OnDialog(Of Form)(Sub(box)
                                        shown = True
                                        box.Close()
                                    End Sub)
            Drive.Run("SPINSERT", "0,0", "5", "")
            Assert.True(shown)
            Assert.Empty(Drive.Entities(Of BlockReference)())
        Finally
            ' 25.0 passes the check, so later tests can run commands again.
            CoreApp.SetSystemVariable("ACADVER", "25.0s (LMS Tech)")
        End Try
    End Sub
End Class
