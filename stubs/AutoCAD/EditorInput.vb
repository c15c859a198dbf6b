' Stand-in for AutoCAD's command line (Autodesk.AutoCAD.EditorInput): each prompt is written to
' standard output and answered by one line of standard input.
Imports System.Globalization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum PromptStatus
        Cancel = -5002
        None = 5000
        [Error] = -5001
        OK = 5100
    End Enum

    Public Class PromptOptions
        Public Property Message As String

        Public Sub New(message As String)
            Me.Message = message
        End Sub
    End Class

    Public Class PromptPointOptions
        Inherits PromptOptions
        Public Property AllowNone As Boolean

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptStringOptions
        Inherits PromptOptions

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptIntegerOptions
        Inherits PromptOptions
        Public Property AllowNone As Boolean
        Public Property AllowNegative As Boolean = True
        Public Property DefaultValue As Integer

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptSelectionOptions
        Public Property MessageForAdding As String = "Select objects: "
        Public Property RejectObjectsOnLockedLayers As Boolean
    End Class

    Public Class PromptResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property StringResult As String

        Friend Sub New(status As PromptStatus, text As String)
            Me.Status = status
            StringResult = text
        End Sub
    End Class

    Public Class PromptPointResult
        Inherits PromptResult
        Public ReadOnly Property Value As Point3d

        Friend Sub New(status As PromptStatus, value As Point3d)
            MyBase.New(status, "")
            Me.Value = value
        End Sub
    End Class

    Public Class PromptIntegerResult
        Inherits PromptResult
        Public ReadOnly Property Value As Integer

        Friend Sub New(status As PromptStatus, value As Integer)
            MyBase.New(status, "")
            Me.Value = value
        End Sub
    End Class

    Public Class PromptSelectionResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property Value As SelectionSet

        Friend Sub New(value As SelectionSet)
            Status = If(value Is Nothing, PromptStatus.Error, PromptStatus.OK)
            Me.Value = value
        End Sub
    End Class

    Public Class SelectionSet
        Private ReadOnly ids As ObjectId()

        Friend Sub New(ids As ObjectId())
            Me.ids = ids
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return ids.Length
            End Get
        End Property

        Public Function GetObjectIds() As ObjectId()
            Return DirectCast(ids.Clone(), ObjectId())
        End Function
    End Class

    ''' <summary>
    ''' A list of DXF codes 0 (type), 2 (block name) and 8 (layer) with case-insensitive wildcards,
    ''' combined by the -4 operators &lt;AND AND&gt; &lt;OR OR&gt;; the top level is an AND.
    ''' </summary>
    Public Class SelectionFilter
        Private ReadOnly values As TypedValue()

        Public Sub New(value As TypedValue())
            values = value
        End Sub

        Friend Function Accepts(entity As Entity) As Boolean
            Dim position = 0
            Return Group(entity, position, False)
        End Function

        Private Function Group(entity As Entity, ByRef position As Integer, isOr As Boolean) As Boolean
            Dim result = Not isOr
            While position < values.Length
                Dim tv = values(position)
                position += 1
                Dim item As Boolean
                If tv.TypeCode = DxfCode.Operator Then
                    Dim op = CStr(tv.Value).ToUpperInvariant()
                    If op.EndsWith(">") Then Return result
                    ' Any opening operator other than <OR, such as <NOT or <XOR, is treated as an
                    ' AND group in this stub, whereas AutoCAD gives those operators their own
                    ' meaning.
                    item = Group(entity, position, op = "<OR")
                Else
                    item = Matches(entity, tv)
                End If
                result = If(isOr, result OrElse item, result AndAlso item)
            End While
            Return result
        End Function

        Private Shared Function Matches(entity As Entity, tv As TypedValue) As Boolean
            Dim text As String
            Select Case tv.TypeCode
                Case DxfCode.Start : text = entity.DxfName
                Case DxfCode.LayerName : text = entity.Layer
                Case DxfCode.BlockName
                    If TypeOf entity IsNot BlockReference Then Return False
                    text = DirectCast(entity, BlockReference).Name
                ' Codes other than 0, 2 and 8 match every entity in this stub, whereas AutoCAD
                ' filters on those codes too.
                Case Else : Return True
            End Select
            Return CStr(tv.Value).Split(","c).Any(Function(p) text.ToUpperInvariant() Like p.Trim().ToUpperInvariant())
        End Function
    End Class

    Public Class Editor
        Private ReadOnly document As Document
        Private implied As ObjectId() = {}
        Public Property CurrentUserCoordinateSystem As Matrix3d = Matrix3d.Identity

        Friend Sub New(document As Document)
            Me.document = document
        End Sub

        Public Sub WriteMessage(message As String)
            Console.Write(message)
        End Sub

        ''' <summary>Writes the prompt and reads one line; Nothing at the end of input.</summary>
        Friend Shared Function Ask(prompt As String) As String
            Console.Write(vbLf & prompt)
            Dim line = Console.In.ReadLine()
            If Console.IsInputRedirected Then Console.WriteLine(If(line, ""))
            Return line
        End Function

        Public Function GetPoint(options As PromptPointOptions) As PromptPointResult
            Do
                Dim line = Ask(options.Message)
                If line Is Nothing Then Return New PromptPointResult(PromptStatus.Cancel, Point3d.Origin)
                If line.Trim() = "" AndAlso options.AllowNone Then Return New PromptPointResult(PromptStatus.None, Point3d.Origin)
                ' Only absolute x,y or x,y,z answers parse here; AutoCAD also takes relative input
                ' starting with @, which this stub counts as invalid and asks again.
                Dim parts = line.Split(","c), c(2) As Double, ok = parts.Length = 2 OrElse parts.Length = 3
                For i = 0 To parts.Length - 1
                    ok = ok AndAlso Double.TryParse(parts(i), NumberStyles.Float, CultureInfo.InvariantCulture, c(Math.Min(i, 2)))
                Next
                If ok Then Return New PromptPointResult(PromptStatus.OK, New Point3d(c(0), c(1), c(2)))
                Console.Write("Invalid point.")
            Loop
        End Function

        Public Function GetString(options As PromptStringOptions) As PromptResult
            Dim line = Ask(options.Message)
            If line Is Nothing Then Return New PromptResult(PromptStatus.Cancel, "")
            Return New PromptResult(PromptStatus.OK, line)
        End Function

        Public Function GetInteger(options As PromptIntegerOptions) As PromptIntegerResult
            Do
                Dim line = Ask(options.Message)
                If line Is Nothing Then Return New PromptIntegerResult(PromptStatus.Cancel, 0)
                If line.Trim() = "" AndAlso options.AllowNone Then Return New PromptIntegerResult(PromptStatus.None, options.DefaultValue)
                Dim value As Integer
                ' A non-integer or refused negative answer is asked again without any message,
                ' whereas AutoCAD reports the error before asking again.
                If Integer.TryParse(line.Trim(), value) AndAlso (value >= 0 OrElse options.AllowNegative) Then Return New PromptIntegerResult(PromptStatus.OK, value)
            Loop
        End Function

        ''' <summary>Reads ALL, or handles separated by spaces; keeps those that pass the filter.</summary>
        Public Function GetSelection(options As PromptSelectionOptions, filter As SelectionFilter) As PromptSelectionResult
            Dim line = Ask(options.MessageForAdding)
            If line Is Nothing OrElse line.Trim() = "" Then Return New PromptSelectionResult(Nothing)
            Dim all = Candidates(filter)
            If line.Trim().ToUpperInvariant() <> "ALL" Then
                Dim wanted = line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(h) h.ToUpperInvariant()).ToList()
                all = all.Where(Function(e) wanted.Contains(e.Handle.ToString())).ToList()
            End If
            Return Result(all)
        End Function

        Public Function SelectAll(filter As SelectionFilter) As PromptSelectionResult
            Return Result(Candidates(filter))
        End Function

        Private Function Candidates(filter As SelectionFilter) As List(Of Entity)
            ' Only model space is searched, whereas AutoCAD's SelectAll also takes entities in
            ' paper space layouts unless the filter limits the layout.
            Return document.Database.ModelSpace.Entities.Where(Function(e) Not e.IsErased AndAlso (filter Is Nothing OrElse filter.Accepts(e))).ToList()
        End Function

        Private Shared Function Result(entities As List(Of Entity)) As PromptSelectionResult
            If entities.Count = 0 Then Return New PromptSelectionResult(Nothing)
            Return New PromptSelectionResult(New SelectionSet(entities.Select(Function(e) e.ObjectId).ToArray()))
        End Function

        Public Sub SetImpliedSelection(selectedObjects As ObjectId())
            implied = selectedObjects
        End Sub

        Public Function SelectImplied() As PromptSelectionResult
            Return New PromptSelectionResult(If(implied.Length = 0, Nothing, New SelectionSet(implied)))
        End Function
    End Class

End Namespace
