' Provides module-level state and selection helpers for elevation blocks. Drawing is the shared
' drawing wrapper that SpotElevationBlock relies on for its transaction and current space. The
' selection functions build DXF filters and return the selection set, or Nothing when the prompt
' does not end with OK. IsValidElevation checks the text of an elevation tag. Precision reads and
' writes the vertex precision held in user settings.
Imports JTBW_AutoCAD.Commons1
Imports JTBW_AutoCAD.Commons2
Imports JTBW_AutoCAD.Xdata_Functions
Imports JTBW_AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports FENROTOR_World
Imports Text.Lookup

Namespace AutoCadUtilities
    Module SelectionHelpers
        Public Overrule As SelleTra.KeepStraightOverrule
        ''' <summary>
        ''' Must be assigned before any SpotElevationBlock is built, because its constructors and
        ''' attribute lookups go through this object's Transaction and CurSpace.
        ''' </summary>
        Public Drawing As JTBW_AutoCAD.AcadDrawing
        ''' <summary>
        ''' Strips up to three leading characters, one per pattern and always in the same order,
        ''' when the current text matches that Like pattern. It then accepts the tag only if the
        ''' first remaining character is a digit. A tag equal to string-table entry 49 is rejected
        ''' straight away.
        ''' </summary>
        Public Function IsValidElevation(strTag As String) As Boolean
            If strTag = StringTable.GetString49() Then
                Return False
            End If
            If strTag Like StringTable.GetString198() Then
                strTag = strTag.Substring(1)
            End If
            If strTag Like StringTable.GetString199() Then
                strTag = strTag.Substring(1)
            End If
            If strTag Like StringTable.GetString200() Then
                strTag = strTag.Substring(1)
            End If
            ' Left on a string shorter than one character returns an empty string, and IsNumeric
            ' of that is False, so a tag that has been stripped to nothing is rejected.
            Return IsNumeric(Left(strTag, 1))

        End Function


        ''' <summary>
        ''' Selectionne les elements selectionnables
        ''' </summary>
        ''' <param name="allDrawingSelected"></param>
        Public Function SelectElevationBlocks(Optional allDrawingSelected As Boolean = False) As SelectionSet

            ' AutoCAD ANDs these two entries, so only entities of the given type whose block name
            ' also matches are picked.
            Dim filList(1) As TypedValue
            filList(0) = New TypedValue(DxfCode.Start, StringTable.GetString201())
            filList(1) = New TypedValue(DxfCode.BlockName, StringTable.GetString202())
            Dim pSelectionFilter As New SelectionFilter(filList)
            Dim selRes As PromptSelectionResult
            ' SelectAll takes matching entities from the whole drawing without prompting. The
            ' interactive branch lets the user pick objects and rejects those on locked layers.
            If allDrawingSelected = True Then
                selRes = ThisEditor.SelectAll(pSelectionFilter)
            Else
                Dim selOpt As New PromptSelectionOptions
                selOpt.RejectObjectsOnLockedLayers = True
                selOpt.MessageForAdding = StringTable.GetString203()
                selRes = ThisEditor.GetSelection(selOpt, pSelectionFilter)
            End If
            ' Any other status, such as a cancelled prompt or an empty result, gives Nothing, so
            ' callers must test for Nothing before using the set.
            If selRes.Status = PromptStatus.OK Then
                Return selRes.Value
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Selectionne les vertices de la couche Topo
        ''' </summary>
        Public Function SelectTopoEntities() As SelectionSet

            ' Operator entries group the filter. Entries 1 to 4 and entries 5 to 8 each pair an
            ' entity type with the topo layer, opening and closing the pair with the same operator
            ' strings. Entries 0 and 9 wrap both pairs in one outer group. The layer name is read
            ' from settings each time the filter is built.
            Dim filList(9) As TypedValue
            filList(0) = New TypedValue(DxfCode.Operator, StringTable.GetString204())
            filList(1) = New TypedValue(DxfCode.Operator, StringTable.GetString205())
            filList(2) = New TypedValue(DxfCode.Start, StringTable.GetString206())
            filList(3) = New TypedValue(DxfCode.LayerName, My.Settings.TopoLayerName)
            filList(4) = New TypedValue(DxfCode.Operator, StringTable.GetString207())
            filList(5) = New TypedValue(DxfCode.Operator, StringTable.GetString205())
            filList(6) = New TypedValue(DxfCode.Start, StringTable.GetString208())
            filList(7) = New TypedValue(DxfCode.LayerName, My.Settings.TopoLayerName)
            filList(8) = New TypedValue(DxfCode.Operator, StringTable.GetString207())
            filList(9) = New TypedValue(DxfCode.Operator, StringTable.GetString209())
            Dim pSelectionFilter As New SelectionFilter(filList)

            Dim selOpt As New PromptSelectionOptions
            ' The prompt names the topo layer from settings, placed between two string-table
            ' fragments.
            selOpt.MessageForAdding = StringTable.GetString210() & My.Settings.TopoLayerName & StringTable.GetString211()
            selOpt.RejectObjectsOnLockedLayers = True
            Dim selRes As PromptSelectionResult = ThisEditor.GetSelection(selOpt, pSelectionFilter)
            If selRes.Status = PromptStatus.OK Then
                Return selRes.Value
            Else
                Return Nothing
            End If


        End Function

        ''' <summary>
        ''' Pour les vertex
        ''' </summary>
        ''' <remarks>a mettre avec le tag de la cote active</remarks>
        Public Property Precision() As String
            Get
                Return My.Settings.Precision
            End Get
            Set(value As String)
                My.Settings.Precision = value
            End Set
        End Property

    End Module

End Namespace
