' Replacement for the maker's helper library JTBW_AutoCAD (drawing, block and block reference
' wrappers), written against the AutoCAD API only.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>A drawing's database together with the transaction the caller works in.</summary>
Public Class AcadDrawing
    Public ReadOnly Property Database As Database
    Public ReadOnly Property Transaction As Transaction

    Public Sub New(database As Database, transaction As Transaction)
        Me.Database = database
        Me.Transaction = transaction
    End Sub

    Public Function CurSpace(mode As OpenMode) As BlockTableRecord
        Return DirectCast(Transaction.GetObject(Database.CurrentSpaceId, mode), BlockTableRecord)
    End Function

    ''' <summary>The drawing's dimension text size (DIMTXT).</summary>
    Public ReadOnly Property CurrentDimTextSize As Double
        Get
            Return Database.Dimtxt
        End Get
    End Property
End Class

Public Class AcadBlock
    Private ReadOnly space As BlockTableRecord
    Private ReadOnly drawing As AcadDrawing

    Public Sub New(space As BlockTableRecord, drawing As AcadDrawing)
        Me.space = space
        Me.drawing = drawing
    End Sub

    ''' <summary>
    ''' Inserts the block of a DXF file, defined once under the file's name (again where redefine),
    ''' with one attribute reference per attribute definition. Nothing where the file does not exist.
    ''' </summary>
    Public Function InsertBlock(path As String, point As Point3d, scale As Double, rotation As Double, mode As OpenMode, redefine As Boolean) As BlockReference
        If Not IO.File.Exists(path) Then Return Nothing
        Dim name = IO.Path.GetFileNameWithoutExtension(path)
        Dim tr = drawing.Transaction
        Dim table = DirectCast(tr.GetObject(drawing.Database.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim definitionId As ObjectId
        If table.Has(name) AndAlso Not redefine Then
            definitionId = table(name)
        Else
            Using source As New Database(False, True)
                source.DxfIn(path, Nothing)
                definitionId = drawing.Database.Insert(name, source, True)
            End Using
        End If
        Dim reference As New BlockReference(point, definitionId) With {.ScaleFactors = New Scale3d(scale), .Rotation = rotation}
        space.AppendEntity(reference)
        tr.AddNewlyCreatedDBObject(reference, True)
        For Each id As ObjectId In DirectCast(tr.GetObject(definitionId, OpenMode.ForRead), BlockTableRecord)
            Dim definition = TryCast(tr.GetObject(id, OpenMode.ForRead), AttributeDefinition)
            If definition IsNot Nothing Then
                Dim attribute As New AttributeReference()
                attribute.SetAttributeFromBlock(definition, reference.BlockTransform)
                reference.AttributeCollection.AppendAttribute(attribute)
                tr.AddNewlyCreatedDBObject(attribute, True)
            End If
        Next
        Return reference
    End Function
End Class

Public Class AcadBlockReference
    Private ReadOnly reference As BlockReference
    Private ReadOnly drawing As AcadDrawing

    Public Sub New(reference As BlockReference, drawing As AcadDrawing)
        Me.reference = reference
        Me.drawing = drawing
    End Sub

    ''' <summary>Ids of the attribute references whose tag equals tag, ignoring case; text does not filter.</summary>
    Public Function GetAtts(tag As String, text As String) As List(Of ObjectId)
        Dim found As New List(Of ObjectId)
        For Each id As ObjectId In reference.AttributeCollection
            If String.Equals(DirectCast(drawing.Transaction.GetObject(id, OpenMode.ForRead), AttributeReference).Tag, tag, StringComparison.OrdinalIgnoreCase) Then found.Add(id)
        Next
        Return found
    End Function
End Class
