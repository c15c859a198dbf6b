''' <summary>
''' Dialog that asks for a whole number and optional text. The caller runs Open to fill the
''' precision list, preselect the precision and unit from stored values, and prefill the fields. It
''' then shows the form and reads DialogResult, which the OK and Cancel handlers set before closing.
''' Validation forces the number back to an integer, and Enter in the multi-line text box can also
''' confirm.
''' </summary>
Public Class frmInsert

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Me.Close()
    End Sub

    Public Sub Open(ByVal Number As Integer, Optional ByVal Text As String = "")
        Me.PrecisionComboBox.Items.Add("0")
        Me.PrecisionComboBox.Items.Add("0.0")
        Me.PrecisionComboBox.Items.Add("0.00")
        Me.PrecisionComboBox.Items.Add("0.000")

        Me.ShowUnitsCheckBox.Checked = My.Settings.ShowUnits

        If AutoCadUtilities.SelectionHelpers.Precision = "Unavailable" Then
            ' Index 3 is "0.000", the finest precision added above.
            Me.PrecisionComboBox.SelectedIndex = 3
        Else
            Me.PrecisionComboBox.SelectedItem = AutoCadUtilities.SelectionHelpers.Precision
        End If

        If My.Settings.DefaultUnit = "Unavailable" Then
            Me.UnitsComboBox.Text = "feet (ft)"
        Else
            Me.UnitsComboBox.Text = My.Settings.DefaultUnit
        End If

        Me.NumberInput.Text = Number.ToString
        Me.TextInput.Text = Text

        Me.TextInput.AcceptsReturn = True
        ' Selecting all of the passed text lets the first keystroke replace it.
        Me.TextInput.SelectionStart = 0
        Me.TextInput.SelectionLength = Text.Length
    End Sub

    Private Sub txNumber_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumberInput.Validated
        ' Val reads only the leading number and CInt rounds half to even, so "12.5kg" becomes "12"
        ' and text with no number, or a number beyond the Integer range, becomes "0".
        Dim number As Double = Val(Me.NumberInput.Text)
        Me.NumberInput.Text = CStr(If(Math.Abs(number) < Integer.MaxValue, CInt(number), 0))
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()
    End Sub

    Private Sub txText_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextInput.KeyUp
        ' KeyUp runs after Enter has added its line break, so Enter confirms only once the text
        ' holds at least two breaks; earlier presses just start new lines.
        If e.KeyCode = Keys.Enter AndAlso Me.TextInput.Text.Split(vbCrLf).Length > 2 Then
            btOK_Click(Nothing, Nothing)
        End If
    End Sub
End Class
