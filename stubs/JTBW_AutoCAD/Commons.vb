' Replacement for the maker's helper library JTBW_AutoCAD, which is not to be had: the members the
' plug-in calls, written against the AutoCAD API only. Activate takes the key and unlocks nothing.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Module Commons1

    Public Function ThisDocument() As Document
        Return Application.DocumentManager.MdiActiveDocument
    End Function

    Public Function ThisEditor() As Editor
        Return ThisDocument()?.Editor
    End Function

    Public Function ThisDatabase() As Database
        Return ThisDocument()?.Database
    End Function

    ''' <summary>Starts a transaction on the database, or on the current drawing's where it is Nothing.</summary>
    Public Function NewTrans(database As Database) As Transaction
        Return If(database, ThisDatabase()).TransactionManager.StartTransaction()
    End Function

    Public Sub Activate(key As String)
    End Sub

End Module

Public Module Commons2

    Public Sub Activate(key As String)
    End Sub

End Module

Public Module Xdata_Functions

    Public Enum XdataType
        AcDbString = 1000
        AcDbInteger16 = 1070
    End Enum

    Public Sub Activate(key As String)
    End Sub

    ''' <summary>
    ''' The application's value on the object: its first value, or the one after the string label
    ''' where a label is given. Nothing where there is none.
    ''' </summary>
    Public Function GetAppXdata(id As ObjectId, appName As String, label As String, ByRef type As XdataType) As Object
        Dim data = id.GetObject(OpenMode.ForRead).XData
        If data Is Nothing Then Return Nothing
        Dim values = data.AsArray()
        Dim start = Array.FindIndex(values, Function(v) v.TypeCode = XdataType.AcDbString + 1 AndAlso String.Equals(CStr(v.Value), appName, StringComparison.OrdinalIgnoreCase))
        If start < 0 Then Return Nothing
        For i = start + 1 To values.Length - 1
            If values(i).TypeCode = XdataType.AcDbString + 1 Then Exit For
            If label = "" OrElse (i > start + 1 AndAlso CStr(values(i - 1).Value) = label) Then
                type = CType(values(i).TypeCode, XdataType)
                Return values(i).Value
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>Replaces the application's data on the object with the value, after the label where one is given.</summary>
    Public Sub SetAppXdata(id As ObjectId, appName As String, value As Object, type As XdataType, label As String)
        Dim data As New ResultBuffer(New TypedValue(XdataType.AcDbString + 1, appName))
        If label <> "" Then data.Add(New TypedValue(XdataType.AcDbString, label))
        data.Add(New TypedValue(type, value))
        id.GetObject(OpenMode.ForWrite).XData = data
    End Sub

End Module
