' Stand-in for AutoCAD's application classes (Autodesk.AutoCAD.ApplicationServices), its colours
' (Autodesk.AutoCAD.Colors) and its colour dialog (Autodesk.AutoCAD.Windows).
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Autodesk.AutoCAD.ApplicationServices

    Public NotInheritable Class Application
        Public Shared ReadOnly Property DocumentManager As New DocumentCollection()
        Public Shared ReadOnly Property AcadApplication As Object = New AcadApplication()

        Public Shared Function ShowModalDialog(form As Form) As DialogResult
            Return form.ShowDialog()
        End Function
    End Class

    ''' <summary>The late-bound application object.</summary>
    Public Class AcadApplication
        ''' <summary>
        ''' Only prints the two corners and leaves the view unchanged, whereas AutoCAD's ZoomWindow
        ''' zooms the drawing to that window.
        ''' </summary>
        Public Sub ZoomWindow(lowerLeft As Object, upperRight As Object)
            Console.WriteLine("Zoom window: (" & Pair(lowerLeft) & ") - (" & Pair(upperRight) & ")")
        End Sub

        Private Shared Function Pair(point As Object) As String
            Return Geometry.Point3d.Fmt(point(0)) & "," & Geometry.Point3d.Fmt(point(1))
        End Function
    End Class

    Public Class DocumentCollection
        Public Property MdiActiveDocument As Document

        ''' <summary>Opens a DXF drawing, or an empty one where the name is empty, and makes it current.</summary>
        Public Function Open(fileName As String) As Document
            Dim db As New Database(True, False)
            If Not String.IsNullOrEmpty(fileName) Then db.DxfIn(fileName, Nothing)
            MdiActiveDocument = New Document(db)
            Return MdiActiveDocument
        End Function
    End Class

    Public Class Document
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As Editor

        Friend Sub New(db As Database)
            Database = db
            Editor = New Editor(Me)
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices.Core
    Public NotInheritable Class Application
        ''' <summary>
        ''' Holds only ACADVER, so any other name, DIMALT included, throws eInvalidInput here.
        ''' AutoCAD answers for every system variable it defines.
        ''' </summary>
        Private Shared ReadOnly variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {{"ACADVER", "25.0s (LMS Tech)"}}

        Public Shared Function GetSystemVariable(name As String) As Object
            If Not variables.ContainsKey(name) Then Throw New Runtime.Exception("eInvalidInput")
            Return variables(name)
        End Function

        Public Shared Sub SetSystemVariable(name As String, value As Object)
            ' Stores any name and value unchecked, whereas AutoCAD rejects names it does not
            ' define and read-only variables such as ACADVER.
            variables(name) = value
        End Sub
    End Class
End Namespace

Namespace Autodesk.AutoCAD.Colors

    Public Enum ColorMethod As Short
        ByLayer = 192
        ByBlock = 193
        ByAci = 195
    End Enum

    Public Structure EntityColor
        Public ReadOnly ColorIndex As Short

        Friend Sub New(index As Short)
            ColorIndex = index
        End Sub
    End Structure

    ''' <summary>An AutoCAD Color Index colour: 0 ByBlock, 256 ByLayer, 1 to 255 the palette.</summary>
    Public NotInheritable Class Color
        Private Shared ReadOnly palette As Integer() = {&HFFFFFF, &HFF0000, &HFFFF00, &HFF00, &HFFFF, &HFF, &HFF00FF, &HFFFFFF, &H808080, &HC0C0C0}
        Public ReadOnly Property ColorIndex As Short

        Private Sub New(index As Short)
            ColorIndex = index
        End Sub

        Public Shared Function FromColorIndex(colorMethod As ColorMethod, colorIndex As Short) As Color
            Return New Color(colorIndex)
        End Function

        Public ReadOnly Property ColorMethod As ColorMethod
            Get
                Return If(ColorIndex = 256, ColorMethod.ByLayer, If(ColorIndex = 0, ColorMethod.ByBlock, ColorMethod.ByAci))
            End Get
        End Property

        Public ReadOnly Property IsByLayer As Boolean
            Get
                Return ColorMethod = ColorMethod.ByLayer
            End Get
        End Property

        Public ReadOnly Property EntityColor As EntityColor
            Get
                Return New EntityColor(ColorIndex)
            End Get
        End Property

        Public ReadOnly Property ColorValue As System.Drawing.Color
            Get
                ' Only indexes inside the short table, and 256, get a table entry; every other
                ' index gives one fixed value. AutoCAD's palette gives each index from 1 to 255
                ' its own colour.
                Dim rgb = If(ColorIndex >= 0 AndAlso ColorIndex < palette.Length, palette(ColorIndex), If(ColorIndex = 256, palette(7), &H999999))
                Return System.Drawing.Color.FromArgb(255, (rgb >> 16) And 255, (rgb >> 8) And 255, rgb And 255)
            End Get
        End Property

        Public ReadOnly Property Red As Byte
            Get
                Return ColorValue.R
            End Get
        End Property

        Public ReadOnly Property Green As Byte
            Get
                Return ColorValue.G
            End Get
        End Property

        Public ReadOnly Property Blue As Byte
            Get
                Return ColorValue.B
            End Get
        End Property
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Windows

    ''' <summary>A small modal form in which the user picks a colour index, 0 (ByBlock) to 256 (ByLayer).</summary>
    Public Class ColorDialog
        Inherits Form
        Public ReadOnly IndexInput As New NumericUpDown With {.Minimum = 0, .Maximum = 256, .Location = New System.Drawing.Point(12, 12)}
        Public ReadOnly OkButton As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New System.Drawing.Point(12, 44)}

        Public Sub New()
            Text = "Select Color"
            ClientSize = New System.Drawing.Size(200, 80)
            Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New System.Drawing.Point(100, 44)}
            Controls.AddRange({IndexInput, OkButton, cancel})
            AcceptButton = OkButton
            CancelButton = cancel
        End Sub

        Public Property Color As Colors.Color
            Get
                Return Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, CShort(IndexInput.Value))
            End Get
            Set(value As Colors.Color)
                IndexInput.Value = Math.Max(0, Math.Min(256, value.ColorIndex))
            End Set
        End Property
    End Class

End Namespace
