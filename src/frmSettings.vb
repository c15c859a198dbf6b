''' <summary>
''' Edits the stored topo layer name and rotation lock: Load copies the saved values into the
''' controls, and OK writes them back, saves, then calls ApplyRotationLock so it sees the new value.
''' Cancel closes without saving.
''' </summary>
Public Class frmSettings

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub frmSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.LayerTextBox.Text = My.Settings.TopoLayerName
        Me.LockRotationCheckBox.Checked = My.Settings.LockRotation
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        My.Settings.TopoLayerName = Me.LayerTextBox.Text
        My.Settings.LockRotation = Me.LockRotationCheckBox.Checked
        My.Settings.Save()

        SelleTra.Commands.ApplyRotationLock()

        Me.Close()
    End Sub
End Class
