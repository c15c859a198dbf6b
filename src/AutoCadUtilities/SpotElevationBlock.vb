' Wraps one spot-elevation block reference and reads or edits it through its attributes and xdata.
' FindAttribute is the central lookup: it opens the first attribute with a given tag for write in
' SelectionHelpers.Drawing's transaction, and it writes new text when text is supplied, so it also
' acts as the setter for the label, caption and note. The elevation is kept twice, as the value
' attribute's Thickness and as formatted text. Thickness, Precision and Units work together:
' changing units converts Thickness, and writing Thickness rewrites the text in the current format
' with an optional unit suffix. Moves, scaling and erasing reopen the block for write first, and
' every call needs an active transaction on the shared drawing.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports JTBW_AutoCAD.Xdata_Functions
Imports Text.Lookup

Namespace AutoCadUtilities
    Friend Class SpotElevationBlock

#Region " init "

        ''' <summary>
        ''' Reassigned whenever the block is reopened for write, in EnsureWritable and in Units, so
        ''' later members always use the most recently opened object.
        ''' </summary>
        Private pBlkRef As BlockReference
        Private pAcadBlkRef As JTBW_AutoCAD.AcadBlockReference
        ''' <summary>
        ''' Temporary format override that only the Precision setter sets. Outside that setter it
        ''' holds string-table entry 49, which tells the Thickness setter to take its format from
        ''' the Precision getter instead.
        ''' </summary>
        Private m_Format As String
        ''' <summary>
        ''' Undefined means the units have not been resolved yet. The Units getter resolves them
        ''' once and caches the result here.
        ''' </summary>
        Private m_Units As UnitsValue = UnitsValue.Undefined

        ''' <summary>
        ''' Initialise l'objet a partir d'un BlockReference existant
        ''' </summary>
        ''' <param name="blkref"></param>
        Public Sub New(blkref As BlockReference)
            Me.pBlkRef = blkref
            pAcadBlkRef = New JTBW_AutoCAD.AcadBlockReference(pBlkRef, SelectionHelpers.Drawing)
        End Sub

        ''' <summary>
        ''' Initialise l'objet a partir d'un nouveau groupe,
        ''' ou avec un report d'echelle
        ''' </summary>
        ''' <param name="insertPoint"></param>
        Public Sub New(insertPoint As Point3d, Optional blockScale As Double = 1.0)
            Dim pBlock As New JTBW_AutoCAD.AcadBlock(SelectionHelpers.Drawing.CurSpace(OpenMode.ForRead), SelectionHelpers.Drawing)

            Dim strblockPath As String = System.IO.Path.GetDirectoryName(My.Application.Info.DirectoryPath)
            strblockPath = System.IO.Path.Combine(strblockPath, StringTable.GetString194())

            Me.pBlkRef = pBlock.InsertBlock(strblockPath, insertPoint, blockScale, 0.0, OpenMode.ForRead, False)
            pAcadBlkRef = New JTBW_AutoCAD.AcadBlockReference(pBlkRef, SelectionHelpers.Drawing)
        End Sub

#End Region

#Region " Proprietes "

        ''' <summary>
        ''' Obtient la taille du bloc reference
        ''' </summary>
        Public Property Scale() As Double
            Get
                ' The absolute value is used so that a mirrored block, whose X scale is negative,
                ' still reports a positive size.
                Return Math.Abs(pBlkRef.ScaleFactors.X)
            End Get
            Set(value As Double)
                Call Me.EnsureWritable()
                Dim matTransScale As Matrix3d
                ' Scales by the ratio of target to current size about the insertion point, so the
                ' block stays in place. For example, a current scale of 2 and a target of 3 give a
                ' factor of 1.5.
                matTransScale = Matrix3d.Scaling(value / Me.Scale, pBlkRef.Position)
                pBlkRef.TransformBy(matTransScale)
            End Set
        End Property

#Region " Description "

        ''' <summary>
        ''' Obtient une propriete (texte) de l'element specifie a partir de sa balise (TAG)
        ''' </summary>
        ''' <param name="wTagname">Balise (TAG) de l'attribut a rechercher</param>
        ''' <param name="strTextString">Propriete (texte) de l'element</param>
        Public Function FindAttribute(wTagname As String, Optional strTextString As String = Nothing) As AttributeReference
            ' Only the first matching attribute is used when several have the same tag. It returns
            ' Nothing when no attribute matches.
            Dim wAttributeReferenceIds As List(Of ObjectId)

            wAttributeReferenceIds = pAcadBlkRef.GetAtts(wTagname, strTextString)


            If wAttributeReferenceIds IsNot Nothing AndAlso wAttributeReferenceIds.Count <> 0 Then

                Dim pAttributeReferenceId As ObjectId = wAttributeReferenceIds(0)
                Dim pAttributeReference As AttributeReference = TryCast(SelectionHelpers.Drawing.Transaction.GetObject(pAttributeReferenceId, OpenMode.ForWrite), AttributeReference)

                If strTextString IsNot Nothing Then
                    pAttributeReference.TextString = strTextString
                End If
                Return pAttributeReference
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' A block without a value attribute counts as Shown.
        ''' </summary>
        Public Property Visibility() As VisibilityState
            Get
                Dim pAttributeValue As AttributeReference = Me.FindAttribute(StringTable.GetString134(), Nothing)
                If IsNothing(pAttributeValue) Then
                    Return VisibilityState.Shown
                ElseIf pAttributeValue.Invisible = True Then
                    Return VisibilityState.Hidden
                Else
                    Return VisibilityState.Shown
                End If
            End Get
            Set(value As VisibilityState)
                ' The value attribute and the tag attribute are switched in opposite directions.
                ' Hidden hides the elevation text and shows the label number, and Shown does the
                ' reverse. Visible is forced to True so that only Invisible controls each
                ' attribute.
                Dim pAttributeValue As AttributeReference = Me.FindAttribute(StringTable.GetString134(), Nothing)
                Dim pAttributeTag As AttributeReference = Me.FindAttribute(StringTable.GetString123(), Nothing)
                If Not IsNothing(pAttributeValue) Then
                    pAttributeValue.Visible = True
                    pAttributeValue.Invisible = value = VisibilityState.Hidden
                End If
                If Not IsNothing(pAttributeTag) Then
                    pAttributeTag.Invisible = value = VisibilityState.Shown
                    pAttributeTag.Visible = True
                End If

            End Set
        End Property

        Public ReadOnly Property Block() As BlockReference
            Get
                Return pBlkRef
            End Get
        End Property

        Public ReadOnly Property Handle() As String
            Get
                Return pBlkRef.Handle.ToString
            End Get
        End Property

        Public Sub SetHighlight(highlight As Boolean)
            If highlight Then pBlkRef.Highlight() Else pBlkRef.Unhighlight()
        End Sub

        ''' <summary>
        ''' The format is derived from the value attribute's current text, so rewriting Thickness
        ''' keeps the same number of decimals the text already shows.
        ''' </summary>
        Public Property Precision() As String
            Get
                Dim pAttributeValue As AttributeReference = Me.FindAttribute(StringTable.GetString134(), Nothing)
                If IsNothing(pAttributeValue) Then
                    Return StringTable.GetString45()

                Else
                    Return CadHelpers.NormalizeNumericSuffix(pAttributeValue.TextString)

                End If

            End Get
            Set(value As String)
                ' Entry 49 cannot be used as a format here, so entry 195 replaces it for the
                ' rewrite.
                If value = StringTable.GetString49() Then
                    m_Format = StringTable.GetString195()
                Else
                    m_Format = value
                End If
                ' Assigning Thickness to itself rewrites the value text in the new format.
                ' m_Format is then set back so later writes use the Precision getter again.
                Thickness = Thickness

                m_Format = StringTable.GetString49()
            End Set
        End Property

        ''' <summary>
        ''' Setting Units first runs the Units setter, which writes the xdata and converts and
        ''' rewrites the current Thickness. The two lines after it then overwrite both Thickness and
        ''' the text with the given elevation and format, so the caller's values are what remain.
        ''' </summary>
        Public Sub ApplyThickness(wElevation As Double, Units As UnitsValue, wCurrentFormat As String)
            Dim pAttributeValue As AttributeReference = Me.FindAttribute(StringTable.GetString134(), Nothing)
            If Not IsNothing(pAttributeValue) Then
                Me.Units = Units
                pAttributeValue.UpgradeOpen()
                pAttributeValue.Thickness = wElevation
                pAttributeValue.TextString = wElevation.ToString(wCurrentFormat, Globalization.CultureInfo.InvariantCulture) &
                    IIf(My.Settings.ShowUnits, CadHelpers.GetUnitName(Me.Units), StringTable.GetString49())
            End If
        End Sub

        ''' <summary>
        ''' Returns 0 when there is no value attribute. Val reads only the leading number, so a unit
        ''' suffix is ignored, and it always treats "." as the decimal point.
        ''' </summary>
        Public Property Thickness() As Double
            Get
                Dim pAttributeValue As AttributeReference = Me.FindAttribute(StringTable.GetString134(), Nothing)
                If IsNothing(pAttributeValue) Then
                    Return 0
                ElseIf Math.Round(Val(pAttributeValue.TextString), 1) = Math.Round(pAttributeValue.Thickness, 1) Then
                    Return pAttributeValue.Thickness
                Else
                    Dim valuestr As String = pAttributeValue.TextString
                    Return Val(valuestr)
                End If
            End Get
            Set(value As Double)
                ' With no value attribute the setter does nothing and raises no error.
                Dim pAttributeValue As AttributeReference = Me.FindAttribute(StringTable.GetString134(), Nothing)
                If IsNothing(pAttributeValue) Then Exit Property
                pAttributeValue.UpgradeOpen()
                pAttributeValue.Thickness = value
                If m_Format <> StringTable.GetString49() Then
                    ' Invariant culture keeps "." as the decimal point, matching how the getter
                    ' reads the text back with Val. The unit suffix is added only when the
                    ' ShowUnits setting is on.
                    pAttributeValue.TextString = value.ToString(m_Format.Trim, Globalization.CultureInfo.InvariantCulture) &
                        IIf(My.Settings.ShowUnits, CadHelpers.GetUnitName(Me.Units), StringTable.GetString49())
                Else
                    pAttributeValue.TextString = value.ToString(Me.Precision, Globalization.CultureInfo.InvariantCulture) &
                        IIf(My.Settings.ShowUnits, CadHelpers.GetUnitName(Me.Units), StringTable.GetString49())
                End If
            End Set
        End Property

        ''' <summary>
        ''' Resolves the units lazily from two sources: the integer stored in xdata and the unit
        ''' that ParseLength reads from the value text. Equal nonzero values are used as they are.
        ''' If both are 0, the default units are used. If only the text gives 0, the stored value is
        ''' used. In any other mismatch the text wins and is written back to xdata. For example,
        ''' stored 0 with text unit 2 stores 2 and returns it.
        ''' </summary>
        Public Property Units() As UnitsValue
            Get
                If Me.m_Units = UnitsValue.Undefined Then

                    Dim xdtype As XdataType
                    Dim storedUnits As Integer
                    Dim textUnits As Integer

                    Try
                        ' A failed xdata read is ignored and leaves storedUnits at 0.
                        storedUnits = GetAppXdata(Me.pBlkRef.ObjectId, StringTable.GetString196(), StringTable.GetString49(), xdtype)
                    Catch ex As Exception

                    End Try
                    Dim pAttributeValue As AttributeReference
                    pAttributeValue = Me.FindAttribute(StringTable.GetString134(), Nothing)
                    If Not IsNothing(pAttributeValue) Then
                        Dim myvalueAsText As String = pAttributeValue.TextString
                        Dim textUnit As UnitsValue = CType(textUnits, UnitsValue)
                        CadHelpers.ParseLength(myvalueAsText, 0.0, textUnit, True)
                        textUnits = CType(textUnit, Integer)
                    End If
                    If textUnits = storedUnits Then
                        If textUnits = 0 Then
                            'ca ne devrait pas arriver
                            Me.m_Units = CadHelpers.GetDefaultUnits()
                        Else
                            Me.m_Units = CType(textUnits, UnitsValue)
                        End If
                    ElseIf textUnits = 0 Then
                        Me.m_Units = CType(storedUnits, UnitsValue)
                    Else
                        ' Reopened for write, with erased objects excluded and locked layers
                        ' forced open, so the xdata can be written even when the block's layer is
                        ' locked.
                        pBlkRef = SelectionHelpers.Drawing.Transaction.GetObject(pBlkRef.ObjectId, OpenMode.ForWrite, False, True)

                        SetAppXdata(pBlkRef.ObjectId, StringTable.GetString196(), textUnits, XdataType.AcDbInteger16, StringTable.GetString49())
                        Me.m_Units = CType(textUnits, UnitsValue)

                    End If
                End If

                Return Me.m_Units
            End Get
            Set(value As UnitsValue)
                ' The old units are read first, which may trigger resolution, before m_Units
                ' changes. m_Units is set before the Thickness conversion so that the rewritten
                ' text takes the new unit suffix.
                Dim oldUnits As UnitsValue = Me.Units
                Me.m_Units = value
                pBlkRef = SelectionHelpers.Drawing.Transaction.GetObject(pBlkRef.ObjectId, OpenMode.ForWrite, False, True)
                SetAppXdata(pBlkRef.ObjectId, StringTable.GetString196(), CType(value, Integer), XdataType.AcDbInteger16, StringTable.GetString49())
                Me.Thickness = CadHelpers.ConvertUnits(Me.Thickness, oldUnits, value)
            End Set
        End Property

        ''' <summary>
        ''' Val followed by CInt rounds to the nearest even integer on a tie, so "3.5" becomes 4.
        ''' Text that is not numeric gives 0.
        ''' </summary>
        Public Property LabelNumber() As Integer
            Get
                Dim pAttributeTag As AttributeReference = Me.FindAttribute(StringTable.GetString123(), Nothing)
                If IsNothing(pAttributeTag) Then
                    Return 0
                Else
                    Return CInt(Val(pAttributeTag.TextString))
                End If
            End Get
            Set(value As Integer)
                ' Writes through FindAttribute, so a block without the tag attribute is left
                ' unchanged without any error.
                Me.FindAttribute(StringTable.GetString123(), value.ToString)
            End Set
        End Property

        ''' <summary>
        ''' Returns entry 49 when the caption attribute is missing. The setter writes through
        ''' FindAttribute in the same way as LabelNumber.
        ''' </summary>
        Public Property Caption() As String
            Get
                Dim patt As AttributeReference = Me.FindAttribute(StringTable.GetString122(), Nothing)
                If IsNothing(patt) Then
                    Return StringTable.GetString49()

                Else
                    Return patt.TextString
                End If
            End Get
            Set(value As String)

                Me.FindAttribute(StringTable.GetString122(), value.ToString)

            End Set
        End Property

        ''' <summary>
        ''' Works the same way as Caption, using the note attribute's tag.
        ''' </summary>
        Public Property Note() As String
            Get

                Dim patt As AttributeReference = Me.FindAttribute(StringTable.GetString197(), Nothing)
                If IsNothing(patt) Then
                    Return StringTable.GetString49()
                Else
                    Return patt.TextString
                End If

            End Get
            Set(value As String)

                Me.FindAttribute(StringTable.GetString197(), value.ToString)
            End Set
        End Property

        ''' <summary>
        ''' Obtient ou definit la coordonnee Est du bloc reference
        ''' </summary>
        Public Property X() As Double
            Get
                Return pBlkRef.Position.X
            End Get

            Set(value As Double)
                ' Keeps Y and Z and changes only X, then moves through MoveTo, so rotation and
                ' scale are not altered.
                Dim pInsertionPoint As New Point3d(value, pBlkRef.Position.Y, pBlkRef.Position.Z)
                Me.MoveTo(pInsertionPoint)
            End Set
        End Property

        ''' <summary>
        ''' Obtient ou definit la coordonnee Nord du bloc reference
        ''' </summary>
        Public Property Y() As Double
            Get
                Return pBlkRef.Position.Y
            End Get

            Set(value As Double)
                Dim pInsertionPoint As New Point3d(pBlkRef.Position.X, value, pBlkRef.Position.Z)
                Me.MoveTo(pInsertionPoint)
            End Set
        End Property

        ''' <summary>
        ''' Deplace le bloc reference a cette position
        ''' </summary>
        ''' <param name="Point"></param>
        Public Sub MoveTo(Point As Point3d)
            Call Me.EnsureWritable()

            ' A pure displacement from the current insertion point to the target. If the overrule
            ' is registered, it still receives this transform through TransformBy.
            Dim Movement As Matrix3d = Matrix3d.Displacement(pBlkRef.Position.GetVectorTo(Point))

            pBlkRef.TransformBy(Movement)
        End Sub
#End Region

        ''' <summary>
        ''' S'assure que le bloc reference est ouvert pour l'ecriture
        ''' </summary>
        Private Sub EnsureWritable()
            ' ObjectId.GetObject uses the database's top transaction, so one must be active. The
            ' field is replaced so that later edits use the write-open object.
            pBlkRef = pBlkRef.ObjectId.GetObject(OpenMode.ForWrite)

        End Sub

        ''' <summary>
        ''' Efface le bloc reference
        ''' </summary>
        Public Sub Remove()
            Call Me.EnsureWritable()
            ' Erase(True) marks the block as erased inside the current transaction. The erase
            ' takes effect when the transaction commits.
            pBlkRef.Erase(True)
        End Sub

        Public Enum VisibilityState
            Shown = 0
            Hidden = 1
        End Enum


#End Region

    End Class


End Namespace
