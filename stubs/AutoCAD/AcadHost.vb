' Stand-in for the AutoCAD program itself (acad.exe): opens a DXF drawing, reads commands from
' standard input at a "Command: " prompt, loads plug-ins with NETLOAD and runs their commands.
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Public Module AcadHost
    Private ReadOnly commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly loaded As New HashSet(Of Assembly)

    Public Sub Main(args As String())
        Application.DocumentManager.Open(If(args.Length > 0, args(0), Nothing))
        Do
            Dim line = Editor.Ask("Command: ")
            If line Is Nothing OrElse line.Trim().ToUpperInvariant() = "QUIT" Then Exit Do
            Execute(line)
        Loop
    End Sub

    ''' <summary>Runs one command line as typed at the Command: prompt.</summary>
    Public Sub Execute(line As String)
        Dim name = line.Trim().Split({" "c}, 2)(0)
        Dim argument = line.Trim().Substring(name.Length).Trim()
        Try
            Select Case name.ToUpperInvariant()
                Case "" : Return
                Case "NETLOAD" : NetLoad(argument)
                Case "LIST" : List()
                Case "ROTATE" : Rotate()
                Case Else
                    If commands.ContainsKey(name) Then
                        commands(name).Invoke(Nothing, Nothing)
                    Else
                        Console.Write("Unknown command """ & name.ToUpperInvariant() & """.")
                    End If
            End Select
        Catch ex As System.Exception
            Console.Write(vbLf & "Error: " & If(ex.InnerException, ex).Message)
        End Try
    End Sub

    ''' <summary>Names of the commands registered so far.</summary>
    Public ReadOnly Property CommandNames As ICollection(Of String)
        Get
            Return commands.Keys
        End Get
    End Property

    Private Sub NetLoad(path As String)
        Dim asm = Assembly.LoadFrom(IO.Path.GetFullPath(path.Trim(""""c)))
        If Not loaded.Add(asm) Then Return
        Dim startType = asm.GetCustomAttributes(Of ExtensionApplicationAttribute)().Select(Function(a) a.Type).FirstOrDefault()
        If startType Is Nothing Then startType = asm.GetTypes().SingleOrDefault(Function(t) GetType(IExtensionApplication).IsAssignableFrom(t))
        Dim types = asm.GetCustomAttributes(Of CommandClassAttribute)().Select(Function(a) a.Type).ToArray()
        If types.Length = 0 Then types = asm.GetTypes()
        ' Only public Shared methods are registered, and each under GlobalName alone. AutoCAD also
        ' registers instance command methods and local command names.
        For Each method In types.SelectMany(Function(t) t.GetMethods(BindingFlags.Public Or BindingFlags.Static))
            Dim command = method.GetCustomAttribute(Of CommandMethodAttribute)()
            If command IsNot Nothing Then commands(command.GlobalName) = method
        Next
        If startType IsNot Nothing Then DirectCast(Activator.CreateInstance(startType), IExtensionApplication).Initialize()
    End Sub

    Private Sub List()
        ' Lists all non-erased model-space entities, without the object selection prompt with
        ' which AutoCAD's LIST starts.
        For Each entity In Application.DocumentManager.MdiActiveDocument.Database.ModelSpace.Entities.Where(Function(e) Not e.IsErased)
            Console.Write(vbLf & entity.Describe())
        Next
    End Sub

    ''' <summary>AutoCAD's ROTATE: selected entities about a base point by an angle in degrees.</summary>
    Private Sub Rotate()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim selection = doc.Editor.GetSelection(New PromptSelectionOptions(), Nothing)
        If selection.Status <> PromptStatus.OK Then Return
        Dim basePoint = doc.Editor.GetPoint(New PromptPointOptions("Specify base point: "))
        If basePoint.Status <> PromptStatus.OK Then Return
        Dim angle As Double
        Dim answer = doc.Editor.GetString(New PromptStringOptions("Specify rotation angle: "))
        ' Accepts only a typed angle in degrees, in invariant format, and ends silently otherwise.
        ' AutoCAD's ROTATE also takes a picked angle and the Copy and Reference options.
        If answer.Status <> PromptStatus.OK OrElse Not Double.TryParse(answer.StringResult, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, angle) Then Return
        Dim rotation = Matrix3d.Rotation(angle * Math.PI / 180, Vector3d.ZAxis, basePoint.Value)
        Using tr = doc.Database.TransactionManager.StartTransaction()
            For Each id In selection.Value.GetObjectIds()
                DirectCast(tr.GetObject(id, OpenMode.ForWrite), Entity).TransformBy(rotation)
            Next
            tr.Commit()
        End Using
    End Sub
End Module
