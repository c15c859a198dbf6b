Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports WinForms = System.Windows.Forms

''' <summary>
''' Drives the host stand-in as a user does: opens a DXF drawing, loads the plug-in with NETLOAD,
''' types commands, answers their prompts and works their dialogs.
''' </summary>
Public Module Drive
    Public ReadOnly BinFolder As String = Path.GetDirectoryName(GetType(AcadHost).Assembly.Location)
    ''' <summary>What the first NETLOAD of the plug-in wrote.</summary>
    Public LoadOutput As String

    Public Function DxfLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double, Optional layer As String = "TOPO") As String
        Return Dxf("LINE", 8, layer, 10, x1, 20, y1, 30, 0, 11, x2, 21, y2, 31, 0)
    End Function

    Public Function DxfText(x As Double, y As Double, height As Double, text As String, Optional layer As String = "TOPO") As String
        Return Dxf("TEXT", 8, layer, 10, x, 20, y, 30, 0, 40, height, 1, text)
    End Function

    ''' <summary>An old hand-drawn mark: two crossing lines of length 5 about the centre, and its text.</summary>
    Public Function DxfMark(x As Double, y As Double, Optional text As String = Nothing) As String
        Return DxfLine(x - 2.5, y, x + 2.5, y) & DxfLine(x, y - 2.5, x, y + 2.5) & If(text Is Nothing, "", DxfText(x + 1, y + 1, 3, text))
    End Function

    Private Function Dxf(type As String, ParamArray pairs As Object()) As String
        Dim s = "0" & vbLf & type & vbLf
        For i = 0 To pairs.Length - 1 Step 2
            s &= pairs(i).ToString() & vbLf & Convert.ToString(pairs(i + 1), Globalization.CultureInfo.InvariantCulture) & vbLf
        Next
        Return s
    End Function

    ''' <summary>Opens a drawing of these DXF entities as the current one, and loads the plug-in.</summary>
    Public Function Open(Optional entities As String = "", Optional insunits As Integer = 6) As Database
        Dim file = Path.Combine(Path.GetTempPath(), "spot-" & Guid.NewGuid().ToString("N") & ".dxf")
        IO.File.WriteAllText(file, String.Join(vbLf, "0", "SECTION", "2", "HEADER", "9", "$INSUNITS", "70", insunits.ToString(), "0", "ENDSEC",
                                                "0", "SECTION", "2", "ENTITIES") & vbLf & entities & "0" & vbLf & "ENDSEC" & vbLf & "0" & vbLf & "EOF" & vbLf)
        Application.DocumentManager.Open(file)
        IO.File.Delete(file)
        Dim output = Run("NETLOAD " & Path.Combine(BinFolder, "App.dll"))
        If LoadOutput Is Nothing Then LoadOutput = output
        Return Application.DocumentManager.MdiActiveDocument.Database
    End Function

    ''' <summary>Types a command and answers its prompts with these lines; returns what it wrote.</summary>
    Public Function Run(command As String, ParamArray answers As String()) As String
        Dim out As New StringWriter(), oldOut = Console.Out, oldIn = Console.In
        Console.SetOut(out)
        Console.SetIn(New StringReader(String.Join(vbLf, answers) & If(answers.Length > 0, vbLf, "")))
        Try
            AcadHost.Execute(command)
        Finally
            Console.SetOut(oldOut)
            Console.SetIn(oldIn)
        End Try
        Return out.ToString()
    End Function

    ''' <summary>The entities of model space that are not erased, read through a transaction.</summary>
    Public Function Entities(Of T As Entity)() As List(Of T)
        Dim db = Application.DocumentManager.MdiActiveDocument.Database
        Using tr = db.TransactionManager.StartTransaction()
            Dim space = DirectCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
            Return space.Cast(Of ObjectId)().Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of T)().Where(Function(e) Not e.IsErased).ToList()
        End Using
    End Function

    ''' <summary>Adds a reference to a block of this name that has no entities or attributes.</summary>
    Public Function AddEmptyBlock(db As Database, name As String, position As Autodesk.AutoCAD.Geometry.Point3d) As BlockReference
        Using tr = db.TransactionManager.StartTransaction()
            Dim block As BlockReference
            Using empty As New Database(False, True)
                block = New BlockReference(position, db.Insert(name, empty, True))
            End Using
            DirectCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord).AppendEntity(block)
            tr.AddNewlyCreatedDBObject(block, True)
            tr.Commit()
            Return block
        End Using
    End Function

    ''' <summary>The marker's attribute reference of this tag.</summary>
    Public Function Att(marker As BlockReference, tag As String) As AttributeReference
        Using tr = marker.Database.TransactionManager.StartTransaction()
            Return marker.AttributeCollection.Cast(Of ObjectId)().Select(Function(id) DirectCast(tr.GetObject(id, OpenMode.ForRead), AttributeReference)).Single(Function(a) a.Tag = tag)
        End Using
    End Function

    ''' <summary>Once a form of type T other than those given is shown, runs the action in its message loop.</summary>
    Public Sub OnDialog(Of T As WinForms.Form)(action As Action(Of T), ParamArray except As WinForms.Form())
        Dim timer As New WinForms.Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim form = WinForms.Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso Not except.Contains(f))
                                   If form Is Nothing Then Return
                                   timer.Stop()
                                   timer.Dispose()
                                   action(form)
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Answers the next InputBox shown over the form with this text.</summary>
    Public Sub AnswerInputBox(over As WinForms.Form, text As String)
        OnDialog(Of WinForms.Form)(Sub(box)
                                       box.Controls.OfType(Of WinForms.TextBox)().Single().Text = text
                                       box.AcceptButton.PerformClick()
                                   End Sub, over)
    End Sub
End Module

''' <summary>Starts each test from the default settings and puts the user's own back afterwards.</summary>
Public MustInherit Class SettingsReset
    Implements IDisposable
    Private ReadOnly saved As New Dictionary(Of String, Object)

    Protected Sub New()
        For Each p As Configuration.SettingsProperty In My.MySettings.Default.Properties
            saved(p.Name) = My.MySettings.Default(p.Name)
        Next
        My.MySettings.Default.Reset()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each pair In saved
            My.MySettings.Default(pair.Key) = pair.Value
        Next
        My.MySettings.Default.Save()
    End Sub
End Class
