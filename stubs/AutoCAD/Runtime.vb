' Stand-in for AutoCAD's runtime classes (Autodesk.AutoCAD.Runtime): the plug-in attributes, the
' extension application interface, runtime classes and the transform overrule.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.Runtime

    Public Enum CommandFlags
        Modal = 0
    End Enum

    <AttributeUsage(AttributeTargets.Method)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String

        ''' <summary>
        ''' The group name and flags are dropped in this stub, while AutoCAD's attribute keeps them
        ''' as GroupName and Flags.
        ''' </summary>
        Public Sub New(groupName As String, globalName As String, flags As CommandFlags)
            Me.GlobalName = globalName
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Assembly)>
    Public NotInheritable Class ExtensionApplicationAttribute
        Inherits Attribute
        Public ReadOnly Property Type As Type

        Public Sub New(type As Type)
            Me.Type = type
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Assembly, AllowMultiple:=True)>
    Public NotInheritable Class CommandClassAttribute
        Inherits Attribute
        Public ReadOnly Property Type As Type

        Public Sub New(type As Type)
            Me.Type = type
        End Sub
    End Class

    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    Public Class Exception
        Inherits System.Exception

        ''' <summary>
        ''' Only a message is carried; AutoCAD's exception is built from an ErrorStatus and exposes
        ''' it.
        ''' </summary>
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public NotInheritable Class RXClass
        Friend ReadOnly Type As Type

        Friend Sub New(type As Type)
            Me.Type = type
        End Sub
    End Class

    Public Class RXObject
        Public Shared Function GetClass(type As Type) As RXClass
            Return New RXClass(type)
        End Function
    End Class

    Public Class Overrule
        Inherits RXObject
        Private Shared ReadOnly registered As New List(Of KeyValuePair(Of Type, Overrule))

        ''' <summary>
        ''' Find does not consult this flag, whereas AutoCAD runs no overrule while it is False.
        ''' </summary>
        Public Shared Property Overruling As Boolean

        Public Shared Sub AddOverrule(targetClass As RXClass, overrule As Overrule, addAtHead As Boolean)
            Dim entry = New KeyValuePair(Of Type, Overrule)(targetClass.Type, overrule)
            If addAtHead Then registered.Insert(0, entry) Else registered.Add(entry)
        End Sub

        Public Shared Sub RemoveOverrule(targetClass As RXClass, overrule As Overrule)
            registered.RemoveAll(Function(e) e.Key Is targetClass.Type AndAlso e.Value Is overrule)
        End Sub

        ''' <summary>The first overrule of that kind registered for the class or one it derives from.</summary>
        Friend Shared Function Find(Of T As Overrule)(type As Type) As T
            Return registered.Where(Function(e) e.Key.IsAssignableFrom(type)).Select(Function(e) TryCast(e.Value, T)).FirstOrDefault(Function(o) o IsNot Nothing)
        End Function
    End Class

    Public Class TransformOverrule
        Inherits Overrule

        ''' <summary>Applies the matrix to the entity, without calling any overrule again.</summary>
        Public Overridable Sub TransformBy(entity As Entity, transform As Matrix3d)
            entity.ApplyTransform(transform)
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Internal
    Public NotInheritable Class Utils
        ''' <summary>The next entity of model space in creation order that is not erased, or Null.</summary>
        Public Shared Function EntNext(id As ObjectId) As ObjectId
            Dim entities = id.Database.ModelSpace.Entities
            For i = entities.IndexOf(DirectCast(id.Target, Entity)) + 1 To entities.Count - 1
                If Not entities(i).IsErased Then Return entities(i).ObjectId
            Next
            Return ObjectId.Null
        End Function
    End Class
End Namespace
