' Shows the spot elevation blocks picked in the drawing in an editable grid and writes the edits
' back when OK is pressed. SelectSpots stores the selection and shows the form. Load reads the
' first spot's precision and visibility, fills the grid through AddPointsToTable and sorts it.
' Each row keeps its display text in cell values and its raw numbers and units in cell tags, and
' the applyingChanges flag keeps the grid's edit events from reprocessing changes made by code.
' Grid edits, renumbering, datum shifts, deletes, pastes and unit changes call NewUndo first, and
' Undo rebuilds the grid from the newest snapshot. OK walks every row, writes it to the stored or
' a newly created block, removes rows marked deleted and preselects the written blocks in the
' editor.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports AcColors = Autodesk.AutoCAD.Colors
Imports AutoCadUtilities
Imports JTBW_AutoCAD.Commons1
Imports Text.Lookup

Public Class frmSpotElv
    ''' <summary>
    ''' Load sets this False. OK sets it True only after the license check passes, and sets it False
    ''' again when the outer Catch stops the row loop.
    ''' </summary>
    Public OKClick As Boolean 'Flag used in main sub to get out of re-entrance loop

    'Spots read from the drawing, keyed by handle
    'If Count = 0, no spots were loaded from the drawing
    Private selStored As New Collection
    'Flag to see if a change is being made by code
    Private applyingChanges As Boolean
    'Undo history
    Private undoHistory As New ArrayList
    'Selection the dialog was opened with
    Private myFilteredSet As Autodesk.AutoCAD.EditorInput.SelectionSet
    'Used to fix problem with editing cell
    Private EditingAColor As Boolean
    'Current last key
    Dim LastKey As Integer = 0
    'Precision last chosen in the dialog, which OK keeps
    Private chosenPrecision As String
    'Precision in effect before the dialog was opened, which Cancel puts back
    Private precisionBefore As String

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Writes the grid back to the drawing; if the license check result differs from the status
    ''' text, nothing is written and the dialog stays open. For each row, the handle cell picks the
    ''' stored SpotElevationBlock or a new one created at the origin. Rows tagged GetString158 are
    ''' removed. Every other row sets label, caption, precision, units, thickness, X, Y and scale on
    ''' its block, with visibility taken from cbDisplay and colour from the colour cell. Numeric and
    ''' unit values come from cell tags, because the cell text is only the formatted display.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        If AppStartup.License.CheckLicenseOrTrial(False, 0, False) <> AppStartup.GetStatusText() Then Exit Sub
        OKClick = True
        ' chosenPrecision follows every precision combo change, so this keeps the precision last
        ' chosen in the dialog.
        SelectionHelpers.Precision = chosenPrecision

        'Use only columns
        If chShowUnits.CheckState <> CheckState.Indeterminate Then My.Settings.ShowUnits = chShowUnits.CheckState = CheckState.Checked
        With SpreadSheet
            Dim newRow As DataGridViewRow
            Dim newSpotCount As Integer = 0
            Dim NewCell As DataGridViewCell

            Dim newFENROTORPoint As SpotElevationBlock
            Dim spotKey As String = StringTable.GetString49()
            ' VB array bounds are inclusive, so this has one slot more than the row count. Only
            ' visible rows that end up with a block fill it, and the ReDim after the loop trims it
            ' to indx entries.
            Dim fenrotorPointArray(.Rows.Count) As ObjectId
            Dim indx As Integer = 0
            Dim errMark As Boolean = False

            SpreadSheet.ClearSelection()
            For Each newRow In .Rows
                ' A row with no handle value gets the GetString49 key, which sends it to the
                ' new-block branch. A handle that selStored does not contain goes there too.
                If newRow.Cells(StringTable.GetString144()).Value Is Nothing Then
                    spotKey = StringTable.GetString49()
                Else
                    spotKey = newRow.Cells(StringTable.GetString144()).Value.ToString
                End If

                Try
                    If spotKey <> StringTable.GetString49() AndAlso selStored.Contains(spotKey) Then
                        newFENROTORPoint = DirectCast(selStored.Item(newRow.Cells(StringTable.GetString144()).Value), SpotElevationBlock)
                    Else
                        ' Rows with no stored spot become new blocks. newSpotCount adds 1 for each
                        ' block created and subtracts 1 for each failed one, and the sign of the
                        ' total picks the message after the loop.
                        newFENROTORPoint = New SpotElevationBlock(New Point3d(0, 0, 0), 1)
                        If newFENROTORPoint.Block Is Nothing Then
                            newSpotCount -= 1
                        Else
                            newSpotCount += 1
                        End If
                    End If
                    ' A failure inside this block only sets errMark, and the loop moves on to the
                    ' next row. A failure before it, in the lookup or the block creation, ends the
                    ' loop through the outer Catch.
                    Try
                        If newRow.Tag = StringTable.GetString158() Then
                            'Mark as deleted
                            newFENROTORPoint.Remove()
                        Else
                            If Not newFENROTORPoint.Block Is Nothing Then
                                ' Hidden rows are still written back; they are only left out of
                                ' the implied selection.
                                If newRow.Visible Then
                                    fenrotorPointArray(indx) = newFENROTORPoint.Block.ObjectId
                                    indx += 1
                                End If
                                Dim newColorIndex As Integer
                                With newRow.Cells
                                    ' The label number is Val of the cell text, so '12' and '12.0'
                                    ' both give 12.
                                    NewCell = .Item(StringTable.GetString133()) : newFENROTORPoint.LabelNumber = IIf(NewCell.Value Is Nothing, StringTable.GetString49(), Val(NewCell.Value))
                                    NewCell = .Item(StringTable.GetString142()) : newFENROTORPoint.Caption = IIf(NewCell.Value Is Nothing, StringTable.GetString49(), NewCell.Value)
                                    ' Every written spot takes the dialog's current precision, not
                                    ' the precision it had before.
                                    newFENROTORPoint.Precision = SelectionHelpers.Precision
                                    newFENROTORPoint.Units = .Item(StringTable.GetString137()).Tag
                                    newFENROTORPoint.Thickness = .Item(StringTable.GetString135()).Tag
                                    newFENROTORPoint.X = .Item(StringTable.GetString139()).Tag
                                    newFENROTORPoint.Y = .Item(StringTable.GetString141()).Tag
                                    newFENROTORPoint.Scale = .Item(StringTable.GetString155()).Tag

                                    ' The combo index is cast straight to VisibilityState, and
                                    ' Load does the reverse, so the order of cbDisplay's items has
                                    ' to follow that enum's order.
                                    newFENROTORPoint.Visibility = CType(cbDisplay.SelectedIndex, SpotElevationBlock.VisibilityState)
                                    NewCell = .Item(StringTable.GetString152())
                                    ' The GetString159 text stands for ACI 256, ByLayer. Any other
                                    ' text goes through Val, so '5' gives 5 and non-numeric text
                                    ' gives 0, which is ByBlock.
                                    If NewCell.Value = StringTable.GetString159() Then
                                        newColorIndex = 256
                                    Else
                                        newColorIndex = Val(NewCell.Value)
                                    End If
                                    newFENROTORPoint.Block.Color = AcColors.Color.FromColorIndex(AcColors.ColorMethod.ByAci, newColorIndex)
                                End With
                            End If
                        End If
                    Catch ex As Exception
                        errMark = True
                    End Try
                Catch ex As Exception
                    'Not a Part
                    Dim msgBy As String = StringTable.GetString160()
                    ' The message is shown in a box and also written to the command line. After
                    ' Exit For, the count messages, the implied selection and Close still run.
                    MsgBox(msgBy)
                    ThisEditor.WriteMessage(StringTable.GetString161() & msgBy)
                    OKClick = False
                    Exit For
                End Try
            Next
            ' The net total picks the message. Three blocks created and none failed gives 3 and
            ' the count message; one created and two failed gives -1 and only the failure message.
            If newSpotCount > 0 Then
                ThisEditor.WriteMessage(StringTable.GetString161() & newSpotCount.ToString & StringTable.GetString162())
            ElseIf newSpotCount < 0 Then
                ThisEditor.WriteMessage(StringTable.GetString163())
            End If
            If errMark Then
                ThisEditor.WriteMessage(StringTable.GetString164())
            End If
            ' With no rows collected, indx is 0 and the array is redimensioned to upper bound -1,
            ' which leaves it empty.
            ReDim Preserve fenrotorPointArray(indx - 1)
            ' Leaves the written blocks preselected in the editor after the dialog closes.
            ThisEditor.SetImpliedSelection(fenrotorPointArray)
        End With
        Me.Close()
    End Sub

    ''' <summary>
    ''' Combo changes already wrote SelectionHelpers.Precision while the dialog was open, so Cancel
    ''' restores the value saved in Load. No block is written on Cancel.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        SelectionHelpers.Precision = precisionBefore
        Me.Close()
    End Sub


    ''' <summary>
    ''' Fills the two combos. Then it either shows the GetString167 hint when no selection was
    ''' stored, or loads the selection into the grid. cmdAct is shown only while the license result
    ''' differs from the status text.
    ''' </summary>
    Private Sub frmSpotElv_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmdAct.Visible = AppStartup.License.Licensed(False, False, True) <> AppStartup.GetStatusText()
        OKClick = False
        ' Item order matters: the GetString48 item is the one that the change handler maps to the
        ' GetString49 precision.
        cbPrecision.Items.Add(StringTable.GetString45())
        cbPrecision.Items.Add(StringTable.GetString46())
        cbPrecision.Items.Add(StringTable.GetString47())
        cbPrecision.Items.Add(StringTable.GetString48())
        precisionBefore = SelectionHelpers.Precision
        ' Setting SelectedIndex raises cbPrecision_SelectedIndexChanged, so
        ' SelectionHelpers.Precision and chosenPrecision already change here, before the spot's own
        ' precision is read.
        cbPrecision.SelectedIndex = 0

        cbDisplay.Items.Add(StringTable.GetString165())
        cbDisplay.Items.Add(StringTable.GetString166())
        cbDisplay.SelectedIndex = 0
        SpreadSheet.Columns(StringTable.GetString152()).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
        If myFilteredSet Is Nothing Then
            lbDesc.Text = StringTable.GetString167()
        Else
            ' Only the first selected spot sets the dialog's precision and display choice. The
            ' other spots are shown with those settings.
            Dim pnt As New SpotElevationBlock(DirectCast(myFilteredSet.GetObjectIds()(0).GetObject(OpenMode.ForRead), BlockReference))
            'Store each part and the bad data into the spreadsheet
            chosenPrecision = SelectionHelpers.Precision
            ' A spot precision equal to GetString49 or matching the GetString168 pattern selects
            ' the GetString48 item. Any other precision is selected as it is.
            If pnt.Precision = StringTable.GetString49() Or pnt.Precision Like StringTable.GetString168() Then
                cbPrecision.SelectedItem = StringTable.GetString48()
                SelectionHelpers.Precision = StringTable.GetString49()
            Else
                cbPrecision.SelectedItem = pnt.Precision
                SelectionHelpers.Precision = pnt.Precision
            End If
            cbDisplay.SelectedIndex = pnt.Visibility
            ' A fresh Collection here means Count > 0 afterwards shows that spots were loaded.
            selStored = New Collection()
            ' Rows are added before UpdateStatus, so the counts include them.
            AddPointsToTable(myFilteredSet)
            UpdateStatus()
            ' SortCompare returns 1 when the first value is smaller, and the grid negates results
            ' for Descending, so this lists label numbers from smallest up.
            SpreadSheet.Sort(colNumber, System.ComponentModel.ListSortDirection.Descending)
        End If
        ' Gives the grid focus, so key handlers such as Ctrl+D and Delete work right away.
        SpreadSheet.Select()
    End Sub


    ''' <summary>
    ''' Entry point. The selection must be stored before the form is shown, because Load reads
    ''' myFilteredSet; if it is Nothing, Load shows only the hint.
    ''' </summary>
    Public Sub SelectSpots()
        'Get Selection and return the value of myFilteredSelection
        myFilteredSet = SelectionHelpers.SelectElevationBlocks(False)
        'This will display the dialog box
        ShowModalDialog(Me)
    End Sub

    ''' <summary>
    ''' Adds one grid row per selected block and keys its SpotElevationBlock by handle in selStored,
    ''' which OK and zoom later look up through the handle cell. applyingChanges stays True while
    ''' the cells are written. CheckFiltered runs at the end, so a filter that is already on also
    ''' applies to the new rows.
    ''' </summary>
    Private Sub AddPointsToTable(ByVal mySet As Autodesk.AutoCAD.EditorInput.SelectionSet)
        applyingChanges = True

        For Each selID As ObjectId In mySet.GetObjectIds()
            Dim ent As BlockReference = DirectCast(selID.GetObject(OpenMode.ForRead), BlockReference)
            Dim pt As New SpotElevationBlock(ent)
            Try
                ' The spot is added before its row is built, so if this Add throws, no row is
                ' created for the spot.
                selStored.Add(pt, pt.Handle)
                With SpreadSheet
                    ' Rows.Add fills the leading columns in order with these seven texts. The
                    ' units text is left as GetString49 because DataGridView_UpdateValueDefault
                    ' fills it below.
                    Dim item(6) As String
                    item(0) = CStr(pt.LabelNumber)
                    item(1) = pt.Thickness.ToString(SelectionHelpers.Precision, Globalization.CultureInfo.InvariantCulture)
                    item(2) = StringTable.GetString49()
                    item(3) = pt.X.ToString(SelectionHelpers.Precision, Globalization.CultureInfo.InvariantCulture)
                    item(4) = pt.Y.ToString(SelectionHelpers.Precision, Globalization.CultureInfo.InvariantCulture)
                    item(5) = pt.Caption
                    item(6) = pt.Handle
                    Dim NewRow As DataGridViewRow = .Rows(.Rows.Add(item))
                    ' Tags keep the unformatted doubles. OK, Undo, precision changes and the datum
                    ' shift all read these tags rather than the formatted text.
                    NewRow.Cells(StringTable.GetString135()).Tag = pt.Thickness
                    NewRow.Cells(StringTable.GetString139()).Tag = pt.X
                    NewRow.Cells(StringTable.GetString141()).Tag = pt.Y

                    'Last used index
                    LastKey += 1
                    ' For example, the third spot loaded gets '3'. DirectSortToOriginal sorts on
                    ' this column to bring back the load order.
                    NewRow.Cells(StringTable.GetString150()).Value = LastKey.ToString

                    ' The first call writes the colour text from the block's ACI. The second
                    ' paints the cell background from that text, so the order matters.
                    NewCellColor(NewRow.Cells(StringTable.GetString152()), pt.Block.ColorIndex)
                    NewCellColor(NewRow.Cells(StringTable.GetString152()))

                    NewRow.Cells(StringTable.GetString155()).Value = pt.Scale.ToString(SelectionHelpers.Precision, Globalization.CultureInfo.InvariantCulture)
                    NewRow.Cells(StringTable.GetString155()).Tag = pt.Scale
                    ' Sets the units without conversion, because the thickness is already in the
                    ' spot's own units.
                    DataGridView_UpdateValueDefault(NewRow.Index, pt.Units, False)
                End With
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                'Don't worry if it fails.  This could be from adding unnecessary data which we really did not want.
            End Try
        Next

        'Release pointer
        applyingChanges = False
        CheckFiltered()
    End Sub

    ''' <summary>
    ''' Copies NewCell's value and tag to every other selected cell in the same column; selected
    ''' cells in other columns are left alone. The tag is copied too, so numeric and unit cells keep
    ''' their text and raw value in step.
    ''' </summary>
    Private Sub CopyCellsToRow(ByVal NewCell As DataGridViewCell)
        For Each aCell As DataGridViewCell In SpreadSheet.SelectedCells
            If Not aCell Is NewCell AndAlso aCell.ColumnIndex = NewCell.ColumnIndex Then
                aCell.Value = NewCell.Value
                aCell.Tag = NewCell.Tag
                ' The colour cell's back colour is rebuilt from the copied text.
                If aCell.ColumnIndex = ColorColumn.Index Then
                    NewCellColor(aCell)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Normalizes the edited cell. Numeric columns get Tag = Val(text) and invariant text, the
    ''' label becomes a whole number, a changed unit is applied with conversion, and colour text is
    ''' mapped to an index and painted. If the edited cell is selected, CopyCellsToRow repeats the
    ''' result down its column. EditColor also calls this directly, with a Nothing sender.
    ''' </summary>
    Private Sub DataGridView_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles SpreadSheet.CellEndEdit
        Dim colorIndex As Integer
        ' CellBeginEdit cleared the form's CancelButton; it is restored here so Esc closes the
        ' dialog again once editing ends.
        MyBase.CancelButton = CancelButton
        ' applyingChanges stops re-entry from the cell writes below and from code-driven edits.
        ' Rows pasted into a dialog opened without spots are edited here too.
        If applyingChanges Then Exit Sub
        applyingChanges = True

        With SpreadSheet
            Dim NewCell As DataGridViewCell = .Rows(e.RowIndex).Cells(e.ColumnIndex)
            Select Case SpreadSheet.Columns(e.ColumnIndex).Name
                Case StringTable.GetString139(), StringTable.GetString141(), StringTable.GetString135(), StringTable.GetString155()
                    ' For example, the text '12.5m' gives Tag 12.5 and text '12.5'. The chosen
                    ' precision is not applied here; the next precision change reformats the text
                    ' from the tag.
                    NewCell.Tag = Val(NewCell.Value)
                    NewCell.Value = CDbl(NewCell.Tag).ToString(Globalization.CultureInfo.InvariantCulture)
                Case StringTable.GetString133()
                    ' CInt rounds Val's result, so '7.6' becomes '8' and 'abc' becomes '0'.
                    NewCell.Value = CInt(Val(NewCell.Value)).ToString()
                Case StringTable.GetString137()
                    ' Mono's grid raises no CurrentCellDirtyStateChanged, so a unit picked there is
                    ' applied here; on Windows that handler has applied it already.
                    Dim newUnits As UnitsValue = ComboUnits2Units(NewCell.Value)
                    ' The units tag still holds the row's current units, so the thickness is
                    ' converted only when the pick really differs.
                    If newUnits <> NewCell.Tag Then DataGridView_UpdateValueDefault(e.RowIndex, newUnits, True)
            End Select
            ' Color2CellColor turns the text into an index, the index overload writes the
            ' normalized text back, and the last call paints the background.
            If NewCell.ColumnIndex = ColorColumn.Index Then
                Color2CellColor(NewCell, colorIndex)
                NewCellColor(NewCell, colorIndex)
                NewCellColor(NewCell)
            End If
            If NewCell.Selected Then
                CopyCellsToRow(NewCell)
            End If
        End With
        applyingChanges = False
    End Sub

    ''' <summary>
    ''' Turns colour text into an ACI index. Upper-cased text matching GetString169 becomes the
    ''' GetString159 text and 256, and text matching GetString170 becomes the GetString171 text and
    ''' 0. Anything else is Val of the text modulo 257: '300' gives 43 and 'red' gives 0. The cell
    ''' text is rewritten only in the first two cases.
    ''' </summary>
    Private Sub Color2CellColor(ByVal NewCell As DataGridViewCell, ByRef colorIndex As Integer)
        If NewCell.Value.ToString.ToUpper Like StringTable.GetString169() Then
            NewCell.Value = StringTable.GetString159()
            colorIndex = 256
        ElseIf NewCell.Value.ToString.ToUpper Like StringTable.GetString170() Then
            NewCell.Value = StringTable.GetString171()
            colorIndex = 0
        Else
            colorIndex = Val(NewCell.Value)
            colorIndex = colorIndex Mod 257
        End If
    End Sub

    ''' <summary>
    ''' Runs on key release. Ctrl+D fills the selection down from its topmost cell, and Delete
    ''' removes rows or clears captions. Both take a snapshot first.
    ''' </summary>
    Private Sub DirectCopyNow(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SpreadSheet.KeyUp
        If e.KeyCode = Keys.D And e.Control Then
            NewUndo()
            'Ignore what we already typed
            applyingChanges = True
            Dim NewCell As DataGridViewCell
            Dim MasterCell As DataGridViewCell = Nothing
            For Each NewCell In SpreadSheet.SelectedCells
                ' The master is the selected cell with the smallest row index; when rows are
                ' equal, the first one met is kept. With cells selected in rows 5, 2 and 8 of one
                ' column, row 2's value goes to rows 5 and 8.
                If MasterCell Is Nothing OrElse NewCell.RowIndex < MasterCell.RowIndex Then
                    MasterCell = NewCell
                End If
            Next
            CopyCellsToRow(MasterCell)
            applyingChanges = False
        ElseIf e.KeyCode = Keys.Delete Then
            NewUndo()
            'Ignore what we already typed
            applyingChanges = True
            With SpreadSheet
                Dim RowsinOrder As New System.Collections.ArrayList
                If .SelectedRows.Count > 0 Then
                    ' Copied into a list first, because Rows.Remove changes SelectedRows while it
                    ' is being walked.
                    For Each SelRow As DataGridViewRow In .SelectedRows
                        RowsinOrder.Add(SelRow)
                    Next

                    For Each row As DataGridViewRow In RowsinOrder
                        If row.Visible Then
                            ' A row without a stored spot is dropped from the grid outright. A
                            ' stored one is only tagged GetString158 and hidden, so that OK can
                            ' remove its block and Undo can bring the row back.
                            If row.Cells(StringTable.GetString144()).Value = StringTable.GetString49() Then
                                .Rows.Remove(row)
                            Else
                                row.Tag = StringTable.GetString158()
                                row.Visible = False
                            End If
                        End If
                    Next
                Else
                    'delete contents of Tag Column
                    For Each NewCell As DataGridViewCell In .SelectedCells
                        ' Without whole rows selected, only caption cells are cleared; other
                        ' columns ignore Delete.
                        Select Case .Columns(NewCell.ColumnIndex).Name
                            Case StringTable.GetString142() : NewCell.Value = StringTable.GetString49()
                        End Select
                    Next
                End If
            End With
            UpdateStatus()
            'back to no redundant data
            applyingChanges = False
        End If
    End Sub

    Private Sub chFiltered_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chFiltered.Click
        CheckFiltered()
    End Sub

    ''' <summary>
    ''' Enter in a filter box moves focus to the next control instead of reaching the form, which
    ''' raises Validated on the box and so applies the filter.
    ''' </summary>
    Private Sub Filter_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FilterGroup.KeyDown, FilterNumber.KeyDown, txFilterColor.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            e.Handled = True
            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End If
    End Sub

    ''' <summary>
    ''' Any finished filter edit turns filtering on.
    ''' </summary>
    Private Sub Filter_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterGroup.Validated, FilterNumber.Validated, txFilterColor.Validated
        chFiltered.CheckState = CheckState.Checked
        CheckFiltered()
    End Sub

    Private Sub Group2Box_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Group2Box.Enter
        ' Indeterminate still counts as filtered in CheckFiltered, because CheckBox.Checked is
        ' True in that state.
        If chFiltered.CheckState = CheckState.Checked Then chFiltered.CheckState = CheckState.Indeterminate
    End Sub
    ''' <summary>
    ''' Rows tagged GetString158 stay hidden in every branch. While filtering is on, in the Checked
    ''' or Indeterminate state, every other row is shown only if CheckRow passes; when Unchecked,
    ''' every other row is shown. UpdateStatus then refreshes the counts.
    ''' </summary>
    Private Sub CheckFiltered()
        If chFiltered.Checked Then
            With SpreadSheet
                Dim Row As DataGridViewRow
                For Each Row In .Rows
                    If Row.Tag = StringTable.GetString158() Then
                        Row.Visible = False
                    Else
                        Row.Visible = CheckRow(Row)
                    End If
                Next
            End With
        ElseIf chFiltered.CheckState = CheckState.Unchecked Then
            Dim Row As DataGridViewRow
            For Each Row In SpreadSheet.Rows
                If Row.Tag = StringTable.GetString158() Then
                    Row.Visible = False
                Else
                    Row.Visible = True
                End If
            Next
        End If
        UpdateStatus()
    End Sub

    ''' <summary>
    ''' A row passes only if its label number passes FilterNumber, its colour index passes
    ''' txFilterColor and its caption passes FilterGroup. The first failing test returns False.
    ''' </summary>
    Private Function CheckRow(ByVal myRow As DataGridViewRow) As Boolean
        'CheckNumber
        Dim number As String = FilterNumber.Text
        Dim myNumber As Integer = Val(myRow.Cells(StringTable.GetString133()).Value)

        If Not number_validate(myNumber, number) Then
            Return False
        End If
        number = txFilterColor.Text
        ' Colour text maps back to an index the same way as elsewhere: the GetString159 text gives
        ' 256, the GetString171 text gives 0, and other text goes through Val.
        Dim color As String = myRow.Cells(StringTable.GetString152()).Value.ToString()
        Select Case color
            Case StringTable.GetString159() : myNumber = 256
            Case StringTable.GetString171() : myNumber = 0
            Case Else : myNumber = Val(myRow.Cells(StringTable.GetString152()).Value)
        End Select
        If Not number_validate(myNumber, number) Then
            Return False
        End If

        Return description_validate(FilterGroup.Text, myRow.Cells(StringTable.GetString142()).Value)
    End Function
    ''' <summary>
    ''' Returns True when the trimmed list equals GetString49, or when any comma-separated element
    ''' accepts num. Elements are tried from left to right, and the first match ends the loop.
    ''' </summary>
    Private Function number_validate(ByVal num As Integer, ByVal strNumberList As String) As Boolean
        strNumberList = strNumberList.Trim
        Dim ReturnValue As Boolean
        If strNumberList = StringTable.GetString49() Then
            ReturnValue = True
        Else
            Dim elements = strNumberList.Split(","c)
            For Each element As String In elements
                element = element.Trim
                ' An element equal to GetString49 accepts every number.
                If element = StringTable.GetString49() Then
                    ReturnValue = True
                    Exit For
                ElseIf element Like StringTable.GetString172() Then
                    ' In this branch, '10-20' splits into 10 and 20, so 15 passes, while 21 goes
                    ' on to the next element.
                    Dim vals = element.Split("-"c)
                    Dim start As Integer = Val(vals(0))
                    Dim ends As Integer = Val(vals(1))
                    If start <= num And num <= ends Then
                        ReturnValue = True
                        Exit For
                    End If
                ElseIf num.ToString() Like element Then
                    ReturnValue = True
                    Exit For
                End If
            Next
            If Not ReturnValue Then
                Return False
            End If
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Same list rules as number_validate, applied to caption text, but each element is only a Like
    ''' pattern. Both sides are upper-cased first, so 'tree*' matches 'Tree 4'.
    ''' </summary>
    Private Function description_validate(ByVal strPatternList As String, ByVal text As String) As Boolean
        strPatternList = strPatternList.Trim
        If strPatternList = StringTable.GetString49() Then
            Return True
        End If
        For Each element As String In strPatternList.Split(","c)
            element = element.Trim
            If element = StringTable.GetString49() Then
                Return True
            End If

            If UCase(text) Like UCase(element) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Stores the new precision in SelectionHelpers and chosenPrecision. It then reformats the
    ''' thickness, X, Y and scale text of every row, hidden and deleted rows included, from their
    ''' tags, so switching precision back and forth never compounds rounding. Label and colour cells
    ''' are not touched. This also fires during Load, when SelectedIndex is set.
    ''' </summary>
    Private Sub cbPrecision_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPrecision.SelectedIndexChanged
        If cbPrecision.SelectedItem = StringTable.GetString48() Then
            SelectionHelpers.Precision = StringTable.GetString49()
        Else
            SelectionHelpers.Precision = cbPrecision.SelectedItem
        End If

        chosenPrecision = SelectionHelpers.Precision
        'Reload the screen with the new precision
        applyingChanges = True
        With SpreadSheet
            For Each Row As DataGridViewRow In SpreadSheet.Rows
                Row.Cells(StringTable.GetString139()).Value = Val(Row.Cells(StringTable.GetString139()).Tag).ToString(SelectionHelpers.Precision, Globalization.CultureInfo.InvariantCulture)
                Row.Cells(StringTable.GetString141()).Value = Val(Row.Cells(StringTable.GetString141()).Tag).ToString(SelectionHelpers.Precision, Globalization.CultureInfo.InvariantCulture)
                Row.Cells(StringTable.GetString135()).Value = Val(Row.Cells(StringTable.GetString135()).Tag).ToString(SelectionHelpers.Precision, Globalization.CultureInfo.InvariantCulture)
                Row.Cells(StringTable.GetString155()).Value = Val(Row.Cells(StringTable.GetString155()).Tag).ToString(SelectionHelpers.Precision, Globalization.CultureInfo.InvariantCulture)
            Next
        End With
        applyingChanges = False
    End Sub

    ''' <summary>
    ''' Collects the distinct visible rows touched by any selected cell and returns them in
    ''' ascending row index: cells in rows 4, 1 and 4 give rows 1 then 4. Hidden rows, including
    ''' those tagged deleted, are skipped, so renumbering, the datum shift, zoom and unit changes
    ''' act only on rows that are shown.
    ''' </summary>
    Private Function RowsSelected() As System.Collections.ArrayList
        Dim RowsinOrder As New System.Collections.ArrayList
        Dim SelectedCell As DataGridViewCell
        Dim selRow As DataGridViewRow
        Dim selRowsinOrder As New System.Collections.ArrayList
        Dim i As Integer
        With SpreadSheet
            'Get Cell selected sure a part
            For Each SelectedCell In SpreadSheet.SelectedCells
                selRow = .Rows(SelectedCell.RowIndex)
                If selRow.Visible Then
                    If Not RowsinOrder.Contains(selRow.Index) Then
                        RowsinOrder.Add(selRow.Index)
                    End If
                End If
            Next

            RowsinOrder.Sort()

            For Each i In RowsinOrder
                selRowsinOrder.Add(.Rows(i))
            Next
        End With
        Return selRowsinOrder
    End Function
    ''' <summary>
    ''' Asks for a starting number and writes consecutive labels down the selected rows in grid
    ''' order: starting at 10 over three rows gives 10, 11 and 12. A reply equal to GetString49
    ''' changes nothing and takes no snapshot. Val reads the reply, so non-numeric text starts from
    ''' 0.
    ''' </summary>
    Private Sub DirectRenum(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenumButton.Click
        Dim startingNumber As Integer = 0
        Dim myString As String
        applyingChanges = True
        myString = InputBox(StringTable.GetString173(), StringTable.GetString174(), StringTable.GetString175())

        If myString <> StringTable.GetString49() Then
            startingNumber = Val(myString)
            NewUndo()
            With SpreadSheet
                For Each SelectedRowInOrder As DataGridViewRow In RowsSelected()
                    SelectedRowInOrder.Cells(StringTable.GetString133()).Value = startingNumber.ToString()
                    startingNumber += 1
                Next
            End With
        End If
        applyingChanges = False
    End Sub

    ''' <summary>
    ''' Adds the entered offset to the thickness tag of each selected visible row and reformats its
    ''' text; 100.0 with an offset of 2.5 becomes 102.5 before formatting. A zero or unreadable
    ''' reply, for which Val gives 0, skips both the snapshot and the change. The offset is added as
    ''' it is, whatever units each row holds.
    ''' </summary>
    Private Sub DirectAdjustDatum(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdjustDatumButton.Click
        Dim DatumAdjustment As Double = 0.0
        applyingChanges = True
        DatumAdjustment = Val(InputBox(StringTable.GetString176(), StringTable.GetString177(), StringTable.GetString34()))
        Dim selectedRow As DataGridViewRow
        If DatumAdjustment <> 0 Then
            NewUndo()
            With SpreadSheet
                For Each selectedRow In RowsSelected()
                    With selectedRow
                        .Cells(StringTable.GetString135()).Tag = .Cells(StringTable.GetString135()).Tag + DatumAdjustment
                        .Cells(StringTable.GetString135()).Value = Val(.Cells(StringTable.GetString135()).Tag).ToString(SelectionHelpers.Precision, Globalization.CultureInfo.InvariantCulture)
                    End With
                Next
            End With
        End If
        applyingChanges = False
    End Sub

#Region "Undo Section"
    ''' <summary>
    ''' Pushes a snapshot of every row, hidden and deleted ones included, as a 13-item list. Undo
    ''' reads the items back by position: 0 label, 1 thickness tag, 2 units tag, 3 X tag, 4 Y tag, 5
    ''' caption, 6 handle, 7 row tag, 8 visible, 9 selected, 10 colour text, 11 load-order key, 12
    ''' scale tag. Adding a field means changing both methods at the same position. The history has
    ''' no limit.
    ''' </summary>
    Private Sub NewUndo()
        Dim row As DataGridViewRow
        Dim snapshot As New ArrayList
        Dim rowplaceHolder As New ArrayList
        With SpreadSheet
            For Each row In .Rows
                rowplaceHolder = New ArrayList
                rowplaceHolder.Add(row.Cells(StringTable.GetString133()).Value)
                rowplaceHolder.Add(row.Cells(StringTable.GetString135()).Tag)
                rowplaceHolder.Add(row.Cells(StringTable.GetString137()).Tag) 'Saving value as tag value
                rowplaceHolder.Add(row.Cells(StringTable.GetString139()).Tag)
                rowplaceHolder.Add(row.Cells(StringTable.GetString141()).Tag)
                rowplaceHolder.Add(row.Cells(StringTable.GetString142()).Value)
                rowplaceHolder.Add(row.Cells(StringTable.GetString144()).Value)
                rowplaceHolder.Add(row.Tag)
                rowplaceHolder.Add(row.Visible)
                rowplaceHolder.Add(row.Selected)
                rowplaceHolder.Add(row.Cells(StringTable.GetString152()).Value)
                rowplaceHolder.Add(row.Cells(StringTable.GetString150()).Value)
                rowplaceHolder.Add(row.Cells(StringTable.GetString155()).Tag)
                snapshot.Add(rowplaceHolder)
            Next
        End With
        undoHistory.Add(snapshot)
    End Sub

    ''' <summary>
    ''' Refills the row's units combo items and sets the combo to newUnits. With ChangeValue, the
    ''' thickness tag is first converted from the units held in the units tag to newUnits and then
    ''' reformatted; X, Y and scale keep their numbers.
    ''' </summary>
    Private Sub DataGridView_UpdateValueDefault(ByVal RowIndex As Integer, ByVal newUnits As UnitsValue, Optional ByVal ChangeValue As Boolean = False)
        Dim myRow As DataGridViewRow = SpreadSheet.Rows(RowIndex)
        ' The row's own units cell is refilled rather than replaced: under Mono, assigning a cell to
        ' the row inserts it and shifts the cells after it one column on.
        Dim NewCell As DataGridViewComboBoxCell = myRow.Cells(StringTable.GetString137())
        NewCell.Items.Clear()
        NewCell.Items.Add(StringTable.GetString178())
        NewCell.Items.Add(StringTable.GetString35())
        NewCell.Items.Add(StringTable.GetString36())
        NewCell.Items.Add(StringTable.GetString37())
        NewCell.Items.Add(StringTable.GetString38())
        NewCell.Items.Add(StringTable.GetString39())
        NewCell.Items.Add(StringTable.GetString40())

        If ChangeValue Then
            ' Read before NewCell.Tag is overwritten below, since the conversion needs the old
            ' units.
            Dim oldvalue As UnitsValue = myRow.Cells(StringTable.GetString137()).Tag
            myRow.Cells(StringTable.GetString135()).Tag = CadHelpers.ConvertUnits(myRow.Cells(StringTable.GetString135()).Tag, oldvalue, newUnits)
            myRow.Cells(StringTable.GetString135()).Value = Val(myRow.Cells(StringTable.GetString135()).Tag).ToString(SelectionHelpers.Precision, Globalization.CultureInfo.InvariantCulture)
        End If

        NewCell.Tag = newUnits
        Try
            ' Feet, inches and undefined use fixed item texts. Other units use
            ' CadHelpers.GetUnitName, and if the cell does not read that text back, or any
            ' exception occurs, the cell falls back to GetString49.
            If newUnits = UnitsValue.Feet Then : NewCell.Value = StringTable.GetString35()
            ElseIf newUnits = UnitsValue.Inches Then : NewCell.Value = StringTable.GetString36()
            ElseIf newUnits = UnitsValue.Undefined Then : NewCell.Value = StringTable.GetString178()
            Else
                NewCell.Value = CadHelpers.GetUnitName(newUnits)
                If NewCell.Value <> CadHelpers.GetUnitName(newUnits) Then NewCell.Value = StringTable.GetString49()
            End If
        Catch ex As Exception
            NewCell.Value = StringTable.GetString49()
        End Try
    End Sub

    ''' <summary>
    ''' Pops the newest snapshot and rebuilds every row from it in the saved order, formatting
    ''' numbers with the current precision. Units go through UpdateValueDefault without conversion,
    ''' because the saved thickness is already in the saved units. With no history, it only sets the
    ''' filter state and refreshes the counts.
    ''' </summary>
    Private Sub Undo()
        Dim rowArray As ArrayList
        Dim rowItem As ArrayList
        applyingChanges = True
        Dim colorindex As Integer
        If undoHistory.Count > 0 Then
            rowArray = undoHistory(undoHistory.Count - 1)
            ' Clearing the grid also drops rows added after the snapshot, such as pasted ones.
            SpreadSheet.Rows.Clear()
            For Each rowItem In rowArray
                With SpreadSheet.Rows(SpreadSheet.Rows.Add())
                    .Cells(StringTable.GetString133()).Value = rowItem(0)
                    .Cells(StringTable.GetString135()).Tag = rowItem(1)
                    .Cells(StringTable.GetString135()).Value = Val(rowItem(1)).ToString(SelectionHelpers.Precision, Globalization.CultureInfo.InvariantCulture)
                    'Setting values directly
                    DataGridView_UpdateValueDefault(.Index, rowItem(2), False)
                    .Cells(StringTable.GetString155()).Tag = rowItem(12)
                    .Cells(StringTable.GetString155()).Value = Val(rowItem(12)).ToString(SelectionHelpers.Precision, Globalization.CultureInfo.InvariantCulture)
                    .Cells(StringTable.GetString139()).Tag = rowItem(3)
                    .Cells(StringTable.GetString139()).Value = Val(rowItem(3)).ToString(SelectionHelpers.Precision, Globalization.CultureInfo.InvariantCulture)
                    .Cells(StringTable.GetString141()).Tag = rowItem(4)
                    .Cells(StringTable.GetString141()).Value = Val(rowItem(4)).ToString(SelectionHelpers.Precision, Globalization.CultureInfo.InvariantCulture)
                    .Cells(StringTable.GetString142()).Value = rowItem(5)
                    .Cells(StringTable.GetString144()).Value = rowItem(6)
                    .Tag = rowItem(7)
                    .Visible = rowItem(8)
                    .Selected = rowItem(9)
                    If rowItem(10) = StringTable.GetString159() Then
                        colorindex = 256
                    ElseIf rowItem(10) = StringTable.GetString171() Then
                        colorindex = 0
                    Else
                        colorindex = Val(rowItem(10))
                    End If
                    .Cells(StringTable.GetString150()).Value = rowItem(11)
                    NewCellColor(.Cells(StringTable.GetString152()), colorindex)
                    NewCellColor(.Cells(StringTable.GetString152()))
                End With
            Next
            undoHistory.RemoveAt(undoHistory.Count - 1)
        End If

        ' The restored Visible flags stay as they were saved until CheckFiltered runs again;
        ' Indeterminate keeps filtering on for that run.
        chFiltered.CheckState = System.Windows.Forms.CheckState.Indeterminate
        UpdateStatus()

        applyingChanges = False
    End Sub

#End Region

    ''' <summary>
    ''' For the columns named in the Case list, compares Val of the cell text and never returns 0:
    ''' it returns 1 when the first value is smaller and -1 otherwise. '9' and '10' are compared as
    ''' 9 and 10, whereas as text '10' would come first. Other columns keep the grid's own
    ''' comparison.
    ''' </summary>
    Private Sub DataGridView_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles SpreadSheet.SortCompare
        Select Case e.Column.Name
            Case StringTable.GetString123(), StringTable.GetString138(), StringTable.GetString140(), StringTable.GetString134(), StringTable.GetString151(), StringTable.GetString179(), StringTable.GetString154()
                Dim decValue As Double
                Dim decValue2 As Double
                decValue = Val(e.CellValue1.ToString)
                decValue2 = Val(e.CellValue2.ToString)
                e.SortResult = IIf(decValue < decValue2, 1, -1)
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Sorts on the load-order key column that AddPointsToTable and paste fill from LastKey, using
    ''' the same Descending direction as the sort in Load.
    ''' </summary>
    Private Sub DirectSortToOriginal(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSort.Click
        SpreadSheet.Sort(SpreadSheet.Columns(StringTable.GetString150()), System.ComponentModel.ListSortDirection.Descending)
    End Sub

    ''' <summary>
    ''' Builds clipboard text from visible rows only: a GetString180 header, then each row after a
    ''' GetString64 separator, with eight fields joined by GetString181 in the order label,
    ''' thickness, units, X, Y, caption, colour, scale. The displayed text is copied, so numbers
    ''' carry the current precision. Paste reads fields by these same positions.
    ''' </summary>
    Private Sub DirectCopySheet(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
        Dim CBstring As String = StringTable.GetString180()
        Dim s As String
        With SpreadSheet
            For Each Row As DataGridViewRow In .Rows
                If Row.Visible Then
                    s = Row.Cells(StringTable.GetString133()).Value.ToString + StringTable.GetString181() + _
                        Row.Cells(StringTable.GetString135()).Value.ToString + StringTable.GetString181() + _
                        Row.Cells(StringTable.GetString137()).Value.ToString + StringTable.GetString181() + _
                        Row.Cells(StringTable.GetString139()).Value.ToString + StringTable.GetString181() + _
                        Row.Cells(StringTable.GetString141()).Value.ToString + StringTable.GetString181() + _
                        Row.Cells(StringTable.GetString142()).Value + StringTable.GetString181() + _
                        Row.Cells(StringTable.GetString152()).Value.ToString() + StringTable.GetString181() + _
                        Row.Cells(StringTable.GetString155()).Value.ToString
                    CBstring = CBstring & StringTable.GetString64() & s
                End If
            Next
        End With
        Clipboard.SetText(CBstring)
    End Sub

    ''' <summary>
    ''' Adds one new row for each clipboard line that has at least five tab-separated fields with
    ''' numeric label, thickness, X and Y. New rows have no handle, so OK creates blocks for them.
    ''' Accepted rows are left selected, and rejected non-blank lines are listed together in one
    ''' message afterwards.
    ''' </summary>
    Private Sub DirectPasteFromSheet(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPaste.Click
        SpreadSheet.Focus()
        Dim NotHandledSpots As String = StringTable.GetString49()
        Dim s As String
        Dim CBstring() As String
        Dim colorIndex As Integer
        Dim newRow As DataGridViewRow
        Dim RowsFromClipboard() As String = Clipboard.GetText.Split(vbCr)
        ' The snapshot is taken before any row is added, so one Undo removes the whole paste.
        NewUndo()
        applyingChanges = True
        SpreadSheet.ClearSelection()
        For Each s In RowsFromClipboard
            CBstring = s.Split(vbTab)
            Dim OK As Boolean = False
            If CBstring.Length >= 5 Then
                'Filter here to eliminate any string that is not an integer, unit chart, or decimal
                If IsNumeric(CBstring(0)) And IsNumeric(CBstring(1)) And IsNumeric(CBstring(3)) And IsNumeric(CBstring(4)) Then
                    ' Grows the array to eight entries so that indexes 5 to 7 exist; fields
                    ' missing from the line read as Nothing.
                    ReDim Preserve CBstring(7)
                    'Create a new Row
                    newRow = SpreadSheet.Rows(SpreadSheet.Rows.Add)
                    With newRow
                        .Cells(StringTable.GetString133()).Value = CBstring(0)
                        .Cells(StringTable.GetString135()).Value = CBstring(1)
                        ' Units text goes through ComboUnits2Units, so unknown text takes the
                        ' drawing's INSUNITS. No conversion is done: the pasted thickness is taken
                        ' as already being in those units.
                        DataGridView_UpdateValueDefault(newRow.Index, ComboUnits2Units(CBstring(2)), False)
                        .Cells(StringTable.GetString139()).Value = CBstring(3)
                        .Cells(StringTable.GetString141()).Value = CBstring(4)
                        .Cells(StringTable.GetString142()).Value = CBstring(5)
                        ' A line without the colour or scale field gets ByLayer and scale 1, as a
                        ' block created on OK has.
                        .Cells(StringTable.GetString152()).Value = If(CBstring(6), StringTable.GetString159())
                        Color2CellColor(.Cells(StringTable.GetString152()), colorIndex)
                        NewCellColor(.Cells(StringTable.GetString152()))
                        'Get Initial Values
                        .Cells(StringTable.GetString133()).Tag = Val(CBstring(0))
                        .Cells(StringTable.GetString135()).Tag = Val(CBstring(1))
                        .Cells(StringTable.GetString139()).Tag = Val(CBstring(3))
                        .Cells(StringTable.GetString141()).Tag = Val(CBstring(4))
                        .Cells(StringTable.GetString155()).Value = If(CBstring(7), 1.ToString())
                        .Cells(StringTable.GetString155()).Tag = Val(.Cells(StringTable.GetString155()).Value)
                        LastKey += 1
                        .Cells(StringTable.GetString150()).Value = LastKey.ToString
                        .Selected = True
                        OK = True
                    End With
                End If
            End If
            'GetBad Rows and save then for display in a MsgBox
            If Not OK AndAlso s.Trim <> StringTable.GetString49() Then
                NotHandledSpots = NotHandledSpots & StringTable.GetString64() & s
            End If
        Next
        UpdateStatus()
        'Allow changes
        applyingChanges = False
        If NotHandledSpots <> StringTable.GetString49() Then
            MsgBox(StringTable.GetString182() & NotHandledSpots)
        End If
    End Sub

    Private Sub DirectUndo(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUndo.Click
        Undo()
    End Sub

    ''' <summary>
    ''' Counts rows for the status labels. A row whose handle cell equals GetString49 counts as
    ''' blank, a row tagged GetString158 as deleted, and any other hidden row as hidden, so a
    ''' deleted row is never also counted as hidden. lbSelected shows the total minus the blank
    ''' rows.
    ''' </summary>
    Public Sub UpdateStatus()
        Dim row As DataGridViewRow
        Dim Invisible As Integer = 0
        Dim blank As Integer = 0
        Dim deleted As Integer = 0
        With SpreadSheet
            For Each row In .Rows
                If row.Cells(StringTable.GetString144()).Value = StringTable.GetString49() Then blank += 1
                If row.Tag = StringTable.GetString158() Then
                    deleted += 1
                ElseIf Not row.Visible Then
                    Invisible += 1
                End If
            Next
        End With

        ' Spots were selected
        If SpreadSheet.RowCount <> 0 Then
            ' Once any row exists, the no-selection hint is cleared.
            lbDesc.Text = StringTable.GetString49()
        End If

        'Update Row Details
        lbTotal.Text = SpreadSheet.RowCount.ToString
        lbSelected.Text = (SpreadSheet.Rows.Count - blank).ToString
        lbDeleted.Text = deleted.ToString
        lbNew.Text = blank.ToString
        lbHidden.Text = Invisible.ToString
    End Sub

    ''' <summary>
    ''' Zooms the editor to the selected visible rows, using the stored spots' X and Y rather than
    ''' the grid text, so unsaved coordinate edits are not followed. The first spot opens a 10 by 10
    ''' box, later spots widen it, and then 20% of the width and height is added on each side. One
    ''' spot at (100, 50) gives (95, 45)-(105, 55), widened to (93, 43)-(107, 57).
    ''' </summary>
    Private Sub DataGridView_ZoomChanges(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuZoom.Click
        Dim selRow As DataGridViewRow
        Dim myFENROTORData As SpotElevationBlock
        Dim minX, minY, maxX, maxY As Double
        Dim found As Boolean
        For Each selRow In RowsSelected()
            ' Rows without a handle value are skipped, since only stored spots have coordinates to
            ' zoom to.
            If selRow.Cells(StringTable.GetString144()).Value IsNot Nothing Then
                myFENROTORData = DirectCast(selStored.Item(selRow.Cells(StringTable.GetString144()).Value), SpotElevationBlock)
                If found Then
                    If minX > myFENROTORData.X Then minX = myFENROTORData.X
                    If minY > myFENROTORData.Y Then minY = myFENROTORData.Y
                    If maxX < myFENROTORData.X Then maxX = myFENROTORData.X
                    If maxY < myFENROTORData.Y Then maxY = myFENROTORData.Y
                Else
                    minX = myFENROTORData.X - 5
                    minY = myFENROTORData.Y - 5
                    maxX = myFENROTORData.X + 5
                    maxY = myFENROTORData.Y + 5
                    found = True
                End If
            End If
        Next
        If found Then
            Dim maxPoint = New Point3d(maxX + (maxX - minX) * 0.2, maxY + (maxY - minY) * 0.2, 0)
            CadHelpers.ZoomWindow(New Point3d(minX - (maxX - minX) * 0.2, minY - (maxY - minY) * 0.2, 0), maxPoint)
        End If
    End Sub

    ''' <summary>
    ''' Enables Copy only when there are rows, Undo only when history exists, and Zoom only when
    ''' some cell is selected.
    ''' </summary>
    Private Sub CellContextMenu_Opening(ByVal sender As System.Object, _
       ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuPopUp.Opening
        mnuCopy.Enabled = SpreadSheet.Rows.Count > 0
        mnuUndo.Enabled = (undoHistory.Count > 0)
        mnuZoom.Enabled = (SpreadSheet.SelectedCells.Count > 0)
    End Sub
    ''' <summary>
    ''' Opens AutoCAD's colour dialog on the current cell's index. On OK, it writes the chosen ACI
    ''' into the cell and runs CellEndEdit directly, so the text is normalized, painted and copied
    ''' to the other selected cells of the column. Cancelling the dialog leaves the cell as it was.
    ''' </summary>
    Private Sub EditColor()
        Dim newColorIndex As Integer = 0
        Dim DlgColor As New Autodesk.AutoCAD.Windows.ColorDialog

        Dim MyCell As DataGridViewCell = SpreadSheet.CurrentCell

        'GetColorIndex
        Select Case MyCell.Value.ToString()
            Case StringTable.GetString159() : newColorIndex = 256
            Case StringTable.GetString171() : newColorIndex = 0
            Case Else : newColorIndex = Val(MyCell.Value)
        End Select
        DlgColor.Color = AcColors.Color.FromColorIndex(AcColors.ColorMethod.ByAci, newColorIndex)
        If DlgColor.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            newColorIndex = DlgColor.Color.EntityColor.ColorIndex
            NewCellColor(MyCell, newColorIndex)
            Dim myEventArgs = New DataGridViewCellEventArgs(MyCell.ColumnIndex, MyCell.RowIndex)
            DataGridView_CellEndEdit(Nothing, myEventArgs)
        End If
    End Sub
    'This is to get around a problem in the DataGridView
    Private Sub Spreadsheet_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles SpreadSheet.CellBeginEdit
        ' Every cell edit starts with a snapshot, so Undo can reverse it. Clearing CancelButton
        ' lets Esc end the edit instead of closing the form.
        NewUndo()
        MyBase.CancelButton = Nothing
        ' Only an edit started with F2 in the colour column is replaced by the colour dialog. The
        ' flag is cleared first, so the next edit does not reopen the dialog.
        If SpreadSheet.Columns(e.ColumnIndex).Name = StringTable.GetString152() AndAlso EditingAColor Then
            EditingAColor = False
            e.Cancel = True
            EditColor()
        End If
    End Sub
    Private Sub Spreadsheet_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SpreadSheet.KeyDown
        ' Records whether the last key pressed was F2; any other key clears the flag.
        EditingAColor = (e.KeyCode = Keys.F2)
    End Sub

    ''' <summary>
    ''' Writes an ACI index as cell text: 0 as the GetString171 text, 256 as the GetString159 text,
    ''' and any other number as digits, so 42 becomes '42'.
    ''' </summary>
    Private Sub NewCellColor(ByVal NewCell As DataGridViewCell, ByVal newColorIndex As Integer)
        'load final value in text format
        If newColorIndex = 0 Then
            NewCell.Value = StringTable.GetString171()
        ElseIf newColorIndex = 256 Then
            NewCell.Value = StringTable.GetString159()
        Else
            NewCell.Value = newColorIndex.ToString()
        End If
    End Sub

    ''' <summary>
    ''' Paints the background from the cell's text, so it has to run after the text is final. Val
    ''' picks the ACI, and 0 and 256, ByBlock and ByLayer, are painted as 7; text that Val reads as
    ''' 0 also gets 7.
    ''' </summary>
    Private Sub NewCellColor(ByVal NewCell As DataGridViewCell)
        Dim newColorIndex As Integer = Val(NewCell.Value)
        If newColorIndex = 0 Then
            newColorIndex = 7
        ElseIf newColorIndex = 256 Then
            newColorIndex = 7
        End If
        NewCell.Style.BackColor = AcColors.Color.FromColorIndex(AcColors.ColorMethod.ByAci, newColorIndex).ColorValue
    End Sub

    ''' <summary>
    ''' Menu route to the colour dialog, active only when the current cell is in the colour column.
    ''' It takes its own snapshot, because no cell edit begins on this path.
    ''' </summary>
    Private Sub DirectChangeColor(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectColor.Click
        If SpreadSheet.Columns(SpreadSheet.CurrentCell.ColumnIndex).Name = StringTable.GetString152() Then
            NewUndo()
            EditingAColor = True
            EditColor()
        End If
    End Sub

    ''' <summary>
    ''' Commits each change at once, so a combo pick reaches Value without leaving the cell. A
    ''' user's units pick then converts the thickness straight away; applyingChanges keeps changes
    ''' made by code from being converted here as well.
    ''' </summary>
    Private Sub DataGridView_CurrentCellDirtyStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpreadSheet.CurrentCellDirtyStateChanged
        If SpreadSheet.IsCurrentCellDirty Then
            SpreadSheet.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
        If Not applyingChanges Then
            If SpreadSheet.CurrentCell.ColumnIndex = SpreadSheet.Columns(StringTable.GetString137()).Index Then
                Dim newUnits As UnitsValue
                newUnits = ComboUnits2Units(SpreadSheet.CurrentCell.Value.ToString)
                applyingChanges = True
                NewUndo()
                DataGridView_UpdateValueDefault(SpreadSheet.CurrentCell.RowIndex, newUnits, True)
                applyingChanges = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps combo text to units by testing Like patterns in a fixed order, where the first match
    ''' wins. Text matching none of them falls back to the drawing's INSUNITS.
    ''' </summary>
    Public Function ComboUnits2Units(ByVal Text As String) As UnitsValue
        If Text Like StringTable.GetString183() Then
            ComboUnits2Units = UnitsValue.Feet
        ElseIf Text Like StringTable.GetString184() Then
            ComboUnits2Units = UnitsValue.Inches
        ElseIf Text Like StringTable.GetString185() Then
            ComboUnits2Units = UnitsValue.Centimeters
        ElseIf Text Like StringTable.GetString186() Then
            ComboUnits2Units = UnitsValue.Decimeters
        ElseIf Text Like StringTable.GetString187() Then
            ComboUnits2Units = UnitsValue.Millimeters
        ElseIf Text Like StringTable.GetString188() Then
            ComboUnits2Units = UnitsValue.Meters
        Else
            ComboUnits2Units = ThisDatabase().Insunits
        End If
    End Function

    ''' <summary>
    ''' Hides the activation button once activation returns the status text.
    ''' </summary>
    Private Sub cmdAct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAct.Click
        If AppStartup.License.EnterActivationKey(StringTable.GetString49(), 0) = AppStartup.GetStatusText() Then cmdAct.Visible = False
    End Sub

    ''' <summary>
    ''' Applies the units chosen in cbUnits to every selected visible row, converting each row's
    ''' thickness from its own current units. applyingChanges blocks re-entry while the rows are
    ''' updated.
    ''' </summary>
    Private Sub Combo_Changes(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbUnits.SelectedIndexChanged
        If applyingChanges Then Exit Sub
        applyingChanges = True
        Dim newUnits = ComboUnits2Units(CStr(cbUnits.SelectedItem))
        NewUndo()
        For Each row As DataGridViewRow In RowsSelected()
            DataGridView_UpdateValueDefault(row.Index, newUnits, True)
        Next
        applyingChanges = False
    End Sub

End Class
