' Stand-in for AutoCAD's drawing database (Autodesk.AutoCAD.DatabaseServices): objects live in
' memory, one instance each, with hex handles in creation order. Transactions nest; one that ends
' without Commit puts back the objects it opened and drops the ones it created.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum

    Public Enum DxfCode
        [Operator] = -4
        Start = 0
        ExtendedDataRegAppName = 1001
        BlockName = 2
        LayerName = 8
    End Enum

    Public Enum UnitsValue
        Undefined = 0
        Inches = 1
        Feet = 2
        Millimeters = 4
        Centimeters = 5
        Meters = 6
        Kilometers = 7
        Decimeters = 14
    End Enum

    Public Enum AttachmentPoint
        BaseLeft = 0
        BaseCenter = 1
    End Enum

    Public NotInheritable Class UnitsConverter
        Private Sub New()
        End Sub

        Public Shared Function GetConversionFactor(fromUnits As UnitsValue, toUnits As UnitsValue) As Double
            If fromUnits = UnitsValue.Undefined OrElse toUnits = UnitsValue.Undefined Then Return 1
            Return InMeters(fromUnits) / InMeters(toUnits)
        End Function

        Private Shared Function InMeters(units As UnitsValue) As Double
            Select Case units
                Case UnitsValue.Inches : Return 0.0254
                Case UnitsValue.Feet : Return 0.3048
                Case UnitsValue.Millimeters : Return 0.001
                Case UnitsValue.Centimeters : Return 0.01
                Case UnitsValue.Decimeters : Return 0.1
                Case UnitsValue.Kilometers : Return 1000
                Case Else : Return 1
            End Select
        End Function
    End Class

    Public Structure Handle
        Public ReadOnly Value As Long

        Public Sub New(value As Long)
            Me.Value = value
        End Sub

        Public Overrides Function ToString() As String
            Return Value.ToString("X")
        End Function
    End Structure

    Public Structure ObjectId
        Friend ReadOnly Target As DBObject

        Friend Sub New(target As DBObject)
            Me.Target = target
        End Sub

        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId()
            End Get
        End Property

        Public ReadOnly Property IsNull As Boolean
            Get
                Return Target Is Nothing
            End Get
        End Property

        Public ReadOnly Property Database As Database
            Get
                Return Target?.Database
            End Get
        End Property

        ''' <summary>Opens the object through the top transaction of its database.</summary>
        Public Function GetObject(mode As OpenMode) As DBObject
            If IsNull Then Throw New Runtime.Exception("eNullObjectId")
            Dim tr = Database.TransactionManager.TopTransaction
            If tr Is Nothing Then Throw New Runtime.Exception("eNoActiveTransactions")
            Return tr.GetObject(Me, mode)
        End Function

        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.Target Is b.Target
        End Operator

        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return a.Target IsNot b.Target
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is ObjectId AndAlso CType(obj, ObjectId) = Me
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return If(Target Is Nothing, 0, Target.GetHashCode())
        End Function
    End Structure

    Public Structure TypedValue
        Public ReadOnly TypeCode As Short
        Public ReadOnly Value As Object

        Public Sub New(typeCode As Integer, value As Object)
            Me.TypeCode = CShort(typeCode)
            Me.Value = value
        End Sub
    End Structure

    Public Class ResultBuffer
        Private ReadOnly values As New List(Of TypedValue)

        Public Sub New(ParamArray values As TypedValue())
            Me.values.AddRange(values)
        End Sub

        Public Sub Add(value As TypedValue)
            values.Add(value)
        End Sub

        Public Function AsArray() As TypedValue()
            Return values.ToArray()
        End Function

    End Class

    Public MustInherit Class DBObject
        Private handleValue As Long
        Private xd As TypedValue() = {}

        Public ReadOnly Property Database As Database
        Public ReadOnly Property IsErased As Boolean
        Public ReadOnly Property OwnerId As ObjectId

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return If(Database Is Nothing, ObjectId.Null, New ObjectId(Me))
            End Get
        End Property

        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(handleValue)
            End Get
        End Property

        Friend Sub AddTo(db As Database, owner As DBObject)
            If _Database Is Nothing Then
                _Database = db
                handleValue = db.NextHandle()
                db.TransactionManager.TopTransaction?.Created.Add(Me)
            End If
            If owner IsNot Nothing Then _OwnerId = owner.ObjectId
        End Sub

        Public Sub [Erase]()
            [Erase](True)
        End Sub

        Public Sub [Erase](erasing As Boolean)
            _IsErased = erasing
        End Sub

        ''' <summary>
        ''' Does nothing, because nothing in this stub tracks whether an object is open for read or
        ''' write; AutoCAD refuses changes to an object opened ForRead until it is upgraded.
        ''' </summary>
        Public Sub UpgradeOpen()
        End Sub

        ''' <summary>All applications' extended data; setting it replaces the named application's part.</summary>
        Public Property XData As ResultBuffer
            Get
                Return If(xd.Length = 0, Nothing, New ResultBuffer(xd))
            End Get
            Set(value As ResultBuffer)
                ' Any application name is accepted here, whereas AutoCAD rejects extended data
                ' whose application name is not registered in the drawing's RegAppTable.
                Dim values = value.AsArray()
                Dim app = CStr(values(0).Value)
                Dim kept As New List(Of TypedValue), skipping = False
                For Each tv In xd
                    If tv.TypeCode = DxfCode.ExtendedDataRegAppName Then skipping = String.Equals(CStr(tv.Value), app, StringComparison.OrdinalIgnoreCase)
                    If Not skipping Then kept.Add(tv)
                Next
                If values.Length > 1 Then kept.AddRange(values)
                xd = kept.ToArray()
            End Set
        End Property

        Friend Function Snapshot() As DBObject
            Return DirectCast(MemberwiseClone(), DBObject)
        End Function

        Friend Sub Restore(copy As DBObject)
            Dim t = [GetType]()
            While t IsNot GetType(Object)
                For Each f In t.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly)
                    f.SetValue(Me, f.GetValue(copy))
                Next
                t = t.BaseType
            End While
        End Sub

        ''' <summary>A copy of the object that belongs to no database yet.</summary>
        Friend Function CopyOutside() As DBObject
            Dim copy = Snapshot()
            copy._Database = Nothing
            Return copy
        End Function
    End Class

    Public Class Entity
        Inherits DBObject
        Public Property Layer As String = "0"
        Public Property Color As Color = Color.FromColorIndex(ColorMethod.ByAci, 256)
        Public Property Visible As Boolean = True

        Public ReadOnly Property ColorIndex As Integer
            Get
                Return Color.ColorIndex
            End Get
        End Property

        Public ReadOnly Property LayerId As ObjectId
            Get
                ' Any layer name gives a record here, since GetLayer creates the missing one;
                ' AutoCAD refuses to set Entity.Layer to a layer the drawing does not contain.
                Return Database.GetLayer(Layer).ObjectId
            End Get
        End Property

        ''' <summary>Applies the matrix, or hands it to the transform overrule registered for this class.</summary>
        Public Sub TransformBy(transform As Matrix3d)
            Dim overrule = If(Runtime.Overrule.Overruling, Runtime.Overrule.Find(Of Runtime.TransformOverrule)([GetType]()), Nothing)
            If overrule Is Nothing Then
                ApplyTransform(transform)
            Else
                overrule.TransformBy(Me, transform)
            End If
        End Sub

        Friend Overridable Sub ApplyTransform(transform As Matrix3d)
        End Sub

        ''' <summary>
        ''' Highlight and Unhighlight do nothing here; in AutoCAD they change how the entity is
        ''' drawn in the editor.
        ''' </summary>
        Public Sub Highlight()
        End Sub

        Public Sub Unhighlight()
        End Sub

        Friend Overridable ReadOnly Property DxfName As String
            Get
                Return "ENTITY"
            End Get
        End Property

        Friend Overridable Function Describe() As String
            Return Handle.ToString() & " " & DxfName & " layer=" & Layer & " color=" & ColorIndex
        End Function

        Friend Shared Function Angle(rotation As Double, transform As Matrix3d) As Double
            Dim v = New Vector3d(Math.Cos(rotation), Math.Sin(rotation), 0).TransformBy(transform)
            Dim a = Math.Atan2(v.Y, v.X)
            If Math.Abs(a) < 0.000000001 Then a = 0
            Return If(a < 0, a + 2 * Math.PI, a)
        End Function

        Friend Shared Function Degrees(radians As Double) As String
            Return Point3d.Fmt(radians * 180 / Math.PI)
        End Function
    End Class

    Public Class Line
        Inherits Entity
        Public Property StartPoint As Point3d
        Public Property EndPoint As Point3d

        Public ReadOnly Property Length As Double
            Get
                Return StartPoint.DistanceTo(EndPoint)
            End Get
        End Property

        Friend Overrides Sub ApplyTransform(transform As Matrix3d)
            StartPoint = StartPoint.TransformBy(transform)
            EndPoint = EndPoint.TransformBy(transform)
        End Sub

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "LINE"
            End Get
        End Property

        Friend Overrides Function Describe() As String
            Return MyBase.Describe() & " from " & StartPoint.ToString() & " to " & EndPoint.ToString()
        End Function
    End Class

    Public Class DBText
        Inherits Entity
        Public Property Position As Point3d
        Public Property AlignmentPoint As Point3d
        Public Property Height As Double = 1
        Public Property Rotation As Double
        Public Property Thickness As Double
        Public Property TextString As String = ""
        Public Property TextStyleId As ObjectId
        Public Property Justify As AttachmentPoint

        Friend Overrides Sub ApplyTransform(transform As Matrix3d)
            Position = Position.TransformBy(transform)
            AlignmentPoint = AlignmentPoint.TransformBy(transform)
            Rotation = Angle(Rotation, transform)
            Height *= transform.GetScale()
        End Sub

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "TEXT"
            End Get
        End Property

        Friend Overrides Function Describe() As String
            Return MyBase.Describe() & " at " & Position.ToString() & " height=" & Point3d.Fmt(Height) & " """ & TextString & """"
        End Function
    End Class

    Public Class AttributeDefinition
        Inherits DBText
        Public Property Tag As String = ""
        Public Property Invisible As Boolean

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "ATTDEF"
            End Get
        End Property
    End Class

    Public Class AttributeReference
        Inherits DBText
        Public Property Tag As String = ""
        Public Property Invisible As Boolean

        ''' <summary>Takes tag, default text, height, visibility and place from the definition.</summary>
        Public Sub SetAttributeFromBlock(definition As AttributeDefinition, blockTransform As Matrix3d)
            Tag = definition.Tag
            TextString = definition.TextString
            Invisible = definition.Invisible
            Layer = definition.Layer
            Height = definition.Height
            Rotation = definition.Rotation
            Position = definition.Position
            AlignmentPoint = definition.AlignmentPoint
            ApplyTransform(blockTransform)
        End Sub

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "ATTRIB"
            End Get
        End Property

        Friend Overrides Function Describe() As String
            Return "    " & Tag & " """ & TextString & """" & If(Invisible, " hidden", "")
        End Function
    End Class

    Public Class AttributeCollection
        Implements IEnumerable(Of ObjectId)
        Private ReadOnly owner As BlockReference
        Private ReadOnly ids As New List(Of ObjectId)

        Friend Sub New(owner As BlockReference)
            Me.owner = owner
        End Sub

        Public Function AppendAttribute(attribute As AttributeReference) As ObjectId
            attribute.AddTo(owner.Database, owner)
            ids.Add(attribute.ObjectId)
            Return attribute.ObjectId
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return ids.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return ids.GetEnumerator()
        End Function
    End Class

    Public Class BlockReference
        Inherits Entity
        Public Property Position As Point3d
        Public Property Rotation As Double
        ''' <summary>Blocks here lie in the XY plane.</summary>
        Public ReadOnly Property Normal As Vector3d = Vector3d.ZAxis
        Public Property ScaleFactors As New Scale3d(1)
        Public ReadOnly Property BlockTableRecord As ObjectId
        Public ReadOnly Property AttributeCollection As AttributeCollection

        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            Me.Position = position
            _BlockTableRecord = blockTableRecord
            _AttributeCollection = New AttributeCollection(Me)
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return DirectCast(BlockTableRecord.Target, BlockTableRecord).Name
            End Get
        End Property

        ''' <summary>From block coordinates to the drawing: scale, then rotate, then move.</summary>
        Public ReadOnly Property BlockTransform As Matrix3d
            Get
                Return Matrix3d.Displacement(Point3d.Origin.GetVectorTo(Position)) *
                       Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Point3d.Origin) *
                       Matrix3d.Scaling(ScaleFactors.X, Point3d.Origin)
            End Get
        End Property

        Friend Overrides Sub ApplyTransform(transform As Matrix3d)
            Position = Position.TransformBy(transform)
            Rotation = Angle(Rotation, transform)
            Dim s = transform.GetScale()
            ScaleFactors = New Scale3d(ScaleFactors.X * s, ScaleFactors.Y * s, ScaleFactors.Z * s)
            For Each id In AttributeCollection
                DirectCast(id.Target, Entity).ApplyTransform(transform)
            Next
        End Sub

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "INSERT"
            End Get
        End Property

        Friend Overrides Function Describe() As String
            Dim s = MyBase.Describe() & " at " & Position.ToString() & " block=" & Name & " rotation=" & Degrees(Rotation) & " scale=" & Point3d.Fmt(ScaleFactors.X)
            For Each id In AttributeCollection
                s &= vbLf & DirectCast(id.Target, Entity).Describe()
            Next
            Return s
        End Function
    End Class

    Public Class Table
        Inherits BlockReference

        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            MyBase.New(position, blockTableRecord)
        End Sub
    End Class

    Public Class LayerTableRecord
        Inherits DBObject
        Public Property Name As String
        Public Property Color As Color = Color.FromColorIndex(ColorMethod.ByAci, 7)
    End Class

    Public Class BlockTableRecord
        Inherits DBObject
        Implements IEnumerable(Of ObjectId)
        Public Const ModelSpace As String = "*Model_Space"
        Public Property Name As String
        Friend ReadOnly Entities As New List(Of Entity)

        Public Function AppendEntity(entity As Entity) As ObjectId
            entity.AddTo(Database, Me)
            Entities.Add(entity)
            Return entity.ObjectId
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            ' Erased entities are listed too, whereas AutoCAD's enumeration of a block table
            ' record leaves out erased entities.
            Return Entities.Select(Function(e) e.ObjectId).ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class BlockTable
        Inherits DBObject
        Friend ReadOnly Records As New Dictionary(Of String, BlockTableRecord)(StringComparer.OrdinalIgnoreCase)

        Public Function Has(name As String) As Boolean
            Return Records.ContainsKey(name)
        End Function

        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                ' An unknown name makes the dictionary throw KeyNotFoundException, where AutoCAD
                ' throws its own Runtime.Exception with eKeyNotFound.
                Return Records(name).ObjectId
            End Get
        End Property

        Public Function Add(record As BlockTableRecord) As ObjectId
            record.AddTo(Database, Me)
            ' A record whose name is already taken replaces the old one here; AutoCAD throws
            ' eDuplicateRecordName instead.
            Records(record.Name) = record
            Return record.ObjectId
        End Function
    End Class

    Public Class Database
        Implements IDisposable
        Private lastHandle As Long = &H1F
        Private ReadOnly blocks As New BlockTable()
        Private ReadOnly layers As New Dictionary(Of String, LayerTableRecord)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Property TransactionManager As New TransactionManager()
        Public Property Insunits As UnitsValue = UnitsValue.Undefined
        Public Property Dimtxt As Double = 2.5

        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            ' Both constructor arguments are ignored and a model space is always built, whereas
            ' AutoCAD creates the default tables and model space only when buildDefaultDrawing is
            ' True.
            blocks.AddTo(Me, Nothing)
            blocks.Add(New BlockTableRecord With {.Name = BlockTableRecord.ModelSpace})
        End Sub

        Friend Function NextHandle() As Long
            lastHandle += 1
            Return lastHandle
        End Function

        Public ReadOnly Property BlockTableId As ObjectId
            Get
                Return blocks.ObjectId
            End Get
        End Property

        Public ReadOnly Property CurrentSpaceId As ObjectId
            Get
                Return blocks(BlockTableRecord.ModelSpace)
            End Get
        End Property

        Friend ReadOnly Property ModelSpace As BlockTableRecord
            Get
                Return blocks.Records(BlockTableRecord.ModelSpace)
            End Get
        End Property

        Friend Function GetLayer(name As String) As LayerTableRecord
            If Not layers.ContainsKey(name) Then
                layers(name) = New LayerTableRecord With {.Name = name}
                layers(name).AddTo(Me, Nothing)
            End If
            Return layers(name)
        End Function

        ''' <summary>Reads an ASCII DXF file's header units and its LINE, TEXT and ATTDEF entities.</summary>
        Public Sub DxfIn(fileName As String, logFilename As String)
            ' logFilename is ignored and no log file is written, unlike AutoCAD's DxfIn.
            For Each entity In DxfReader.Read(fileName, Me)
                ModelSpace.AppendEntity(entity)
            Next
        End Sub

        ''' <summary>Copies the model space of another drawing into the block definition of that name.</summary>
        Public Function Insert(blockName As String, dataBase As Database, preserveSourceDatabase As Boolean) As ObjectId
            Dim record As BlockTableRecord = Nothing
            If Not blocks.Records.TryGetValue(blockName, record) Then
                record = New BlockTableRecord With {.Name = blockName}
                blocks.Add(record)
            End If
            record.Entities.Clear()
            For Each entity In dataBase.ModelSpace.Entities.Where(Function(e) Not e.IsErased)
                record.AppendEntity(DirectCast(entity.CopyOutside(), Entity))
            Next
            Return record.ObjectId
        End Function

        ''' <summary>
        ''' Empty here, where AutoCAD's Dispose frees the unmanaged drawing database.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class TransactionManager
        Friend ReadOnly Stack As New List(Of Transaction)

        Public Function StartTransaction() As Transaction
            Dim tr As New Transaction(Me)
            Stack.Add(tr)
            Return tr
        End Function

        Public ReadOnly Property TopTransaction As Transaction
            Get
                Return If(Stack.Count = 0, Nothing, Stack(Stack.Count - 1))
            End Get
        End Property
    End Class

    Public Class Transaction
        Implements IDisposable
        Private ReadOnly manager As TransactionManager
        Private ReadOnly opened As New Dictionary(Of DBObject, DBObject)
        Friend ReadOnly Created As New List(Of DBObject)
        Private ended As Boolean

        Friend Sub New(manager As TransactionManager)
            Me.manager = manager
        End Sub

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return GetObject(id, mode, False, False)
        End Function

        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            ' The mode and both flags are ignored, so erased objects open too, where AutoCAD
            ' throws eWasErased unless openErased is True.
            If id.IsNull Then Throw New Runtime.Exception("eNullObjectId")
            Keep(id.Target)
            If TypeOf id.Target Is BlockReference Then
                For Each att In DirectCast(id.Target, BlockReference).AttributeCollection
                    Keep(att.Target)
                Next
            End If
            Return id.Target
        End Function

        Private Sub Keep(obj As DBObject)
            If Not opened.ContainsKey(obj) Then opened(obj) = obj.Snapshot()
        End Sub

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If Not add Then obj.Erase()
        End Sub

        Public Sub Commit()
            If ended Then Return
            ended = True
            manager.Stack.Remove(Me)
            Dim parent = manager.TopTransaction
            If parent Is Nothing Then Return
            For Each pair In opened
                If Not parent.opened.ContainsKey(pair.Key) Then parent.opened(pair.Key) = pair.Value
            Next
            parent.Created.AddRange(Created)
        End Sub

        Public Sub Abort()
            If ended Then Return
            ended = True
            manager.Stack.Remove(Me)
            For Each pair In opened
                pair.Key.Restore(pair.Value)
            Next
            For Each obj In Created
                TryCast(obj.OwnerId.Target, BlockTableRecord)?.Entities.Remove(TryCast(obj, Entity))
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Abort()
        End Sub
    End Class

End Namespace
