Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Text.Lookup

Namespace AutoCadUtilities
Partial Module CadHelpers

    Public Sub ZoomWindow(lowerLeft As Point3d, upperRight As Point3d)
        ' The application object is reached late-bound, so the method is resolved by name at run
        ' time; both corners go as three-element arrays of doubles.
        CallByName(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, StringTable.GetString236(), CallType.Method, lowerLeft.ToArray, upperRight.ToArray)
    End Sub


    ''' <summary>
    ''' Auxiliary function that given a string 
    ''' that represents a file name 
    ''' searches it through all folders 
    ''' in search paths and returns its complete name.
    ''' (in case it is present in one of them; 
    ''' otherwise it returns base input string)
    ''' Also the file name could be input without extension.
    ''' </summary>
    ''' <param name="fileName"> file name (with or without extension).</param>
    ''' <returns>Found file or just file name if it doesn't find anything.</returns>
    Public Function ResolveFilePath(fileName As String) As String
        Dim result As String
        ' If the name includes a folder 
        ' and in fact represents a complete file name,
        ' then we just check existence of it.
        If fileName.ToLower Like StringTable.GetString237() Then
            ' A full path that exists is returned as is. If it is missing, only the bare name is
            ' kept, so the folder and extension are dropped before the search below.
            result = fileName
            If IO.File.Exists(result) Then
                Return result
            Else
                fileName = IO.Path.GetFileNameWithoutExtension(result)
            End If
        End If
        Dim supportPaths() As String = GetSupportPaths()
        result = fileName
        For Each supportPath As String In supportPaths
            ' Entries are trimmed, so spaces around the separators in the path list do not matter.
            result = supportPath.Trim
            result += StringTable.GetString238() + fileName + StringTable.GetString239()

            ' The first support path that holds the file wins, so the order of the list sets
            ' precedence.
            If IO.File.Exists(result) Then Exit For
            ' Resetting here means an unresolved search returns the bare name, not the last
            ' candidate tried.
            result = fileName
        Next
        Return result
    End Function

    ''' <summary>
    ''' Function to get paths where source are located
    ''' as defined on current user's defaults.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetSupportPaths() As String()
        ' Three chained late-bound property reads return one delimited string. Splitting on ';'
        ' keeps empty entries, for example after a trailing separator.
        Return CStr(CallByName(CallByName(CallByName(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, StringTable.GetString240(), CallType.Get), StringTable.GetString241(), CallType.Get), StringTable.GetString242(), CallType.Get)).Split(";"c)
    End Function

    ''' <summary>
    ''' Auxiliary function that takes a numeric string
    ''' and builds a suffix with one element
    ''' for each digit following its decimal separator.
    ''' </summary>
    ''' <param name="text"> original numeric string</param>
    ''' <returns> the built suffix, or the base string 
    ''' if there are no digits after the separator</returns>
    Public Function NormalizeNumericSuffix(text As String) As String
        ' control flow variables
        Dim position As Int32, hasDigit As Boolean = True

        ' we start with the base string
        Dim suffix As String = StringTable.GetString49()

        ' here we check whether we have
        ' a decimal separator as part of our string
        position = text.IndexOf(StringTable.GetString243())
        ' A separator at index 0 is not counted, so such text returns the base string.
        If position > 0 Then

            ' Only the digits right after the first separator are counted, and the first non-digit
            ' ends the loop. Three digits followed by a letter append three elements.
            While hasDigit

                ' we try to increment our counter
                position += 1

                ' now we have to check whether we already 
                ' have exhausted our original string 
                ' or there is no more numeric values 
                ' after our decimal point
                If position < text.Length Then
                    ' check whether the following character is numeric
                    hasDigit = IsNumeric(text.Substring(position, 1))
                Else
                    ' otherwise stop cycle immediately
                    hasDigit = False
                End If

                ' do we still meet above criteria?
                ' if yes, extend our answer string
                If hasDigit Then
                    suffix &= StringTable.GetString34()
                End If
            End While

        End If

        ' check whether we are still working with 
        ' the base string
        ' if yes, then return it
        ' otherwise use processed string
        Return CStr(IIf(suffix = StringTable.GetString49(), StringTable.GetString49(), StringTable.GetString244() & suffix))
    End Function

    ''' <summary>
    ''' Function to get a color-representing decimal integer
    ''' of specified Entity.
    ''' </summary>
    ''' <param name="current"></param>
    ''' <returns></returns>
    Public Function GetEntityRgb(current As Entity) As Int32
        Dim entityColor As Autodesk.AutoCAD.Colors.Color = GetEntityColor(current)
        ' RGB packs red + green*256 + blue*65536. Pure red gives 255 and pure blue gives 16711680.
        Return RGB(entityColor.Red, entityColor.Green, entityColor.Blue)
    End Function

    ' Auxiliary function to read unit-related
    ' system variables of the current session
    Public Function ReadSystemVariable(ByRef isSet As Boolean, factor As Double, Optional document As Object = Nothing) As Double
        ' in case no parameter passed, 
        ' use current drawing as default
        If document Is Nothing Then
            document = JTBW_AutoCAD.Commons1.ThisDocument()
        End If

        ' then read specific variables if available
        Try
            ' Any nonzero value counts as set. If either read throws, the exception is absorbed
            ' and the factor passed in is returned unchanged.
            isSet = (Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable(StringTable.GetString245()) <> 0)
            factor = CDbl(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable(StringTable.GetString246()))

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

        ' return the factor read so far
        Return factor
    End Function

    ' Auxiliary function to convert a distance measured in a given unit fromUnits
    ' to destination unit toUnits using Autocad's native procedure
    Public Function ConvertUnits(value As Double, fromUnits As UnitsValue, toUnits As UnitsValue) As Double
        ' From millimeters to meters the factor is 0.001, so 2500 becomes 2.5.
        Return UnitsConverter.GetConversionFactor(fromUnits, toUnits) * value
    End Function

    ' Auxiliary function to get the String representation or code of an AutoCAD units system object
    Public Function GetUnitName(units As UnitsValue) As String
        Dim name As String

        ' define associated string according
        ' to passed unit
        Select Case units
            Case UnitsValue.Centimeters
                name = StringTable.GetString38()

            Case UnitsValue.Meters
                name = StringTable.GetString40()

            Case UnitsValue.Decimeters
                name = StringTable.GetString39()

            Case UnitsValue.Millimeters
                name = StringTable.GetString37()

            Case UnitsValue.Feet
                name = StringTable.GetString247()

            Case UnitsValue.Undefined
                name = StringTable.GetString49()

            Case UnitsValue.Inches
                name = StringTable.GetString248()

            Case Else
                ' Any unit not listed falls back to its enum name.
                name = units.ToString

        End Select
        Return name
    End Function

    ' Auxiliary function to convert a String representation to a length and its Unit
    Public Sub ParseLength(text As String, ByRef length As Double, ByRef units As UnitsValue, Optional noDefault As Boolean = False)
        ' set string to compare to lower case with 
        text = text.Trim.ToLower

        ' Feet-inches notation is tested before the single-unit patterns.
        If text Like StringTable.GetString249() Or text Like StringTable.GetString250() Then
            ' case of unit expressed in feet-inches notation

            ' split string at the feet mark
            Dim parts() As String = text.Split("'"c)
            Dim feetAndInchesParts(1) As String, inchesText As String, feetText As String

            ' for safety sake we will proceed
            ' only if we get full number of parts
            ' that we expect
            If parts.Length = (feetAndInchesParts.GetUpperBound(0) + 1) Then
                ' exchange produced parts on a string-to-string basis
                feetAndInchesParts = parts
                ' get string representing amount of feet
                feetText = feetAndInchesParts(0)
                ' get string representing amount of inches
                inchesText = feetAndInchesParts(1)
                ' compose global number in feet
                ' (inches divided by 12)
                length = (Val(feetText) + (Val(inchesText) / 12))
                ' specify found Unit value as "feet"
                units = UnitsValue.Feet
            End If
        Else ' case a number >> Val(w) function produces a DOUBLE number
            ' Val reads only the leading number and always uses '.' as the decimal mark, whatever
            ' the culture. Trailing unit letters are ignored, and text with no leading digits
            ' gives 0.
            length = Val(text)

            ' Patterns are tried in order and the first match wins. These four entries are the
            ' same ones GetDefaultUnits uses, so both read those units alike.
            If text Like StringTable.GetString185() Then
                units = UnitsValue.Centimeters

            ElseIf text Like StringTable.GetString186() Then
                units = UnitsValue.Decimeters

            ElseIf text Like StringTable.GetString187() Then
                units = UnitsValue.Millimeters

            ElseIf text Like StringTable.GetString188() Then
                units = UnitsValue.Meters

            ElseIf text Like StringTable.GetString251() Or text Like StringTable.GetString252() Then
                units = UnitsValue.Inches

            ElseIf text Like StringTable.GetString253() Then
                units = UnitsValue.Feet

            Else
                ' A bare number takes the default unit unless noDefault is set. Other unrecognised
                ' text is Undefined, but length still holds whatever Val read.
                If IsNumeric(text) Then
                    If noDefault Then
                        units = UnitsValue.Undefined
                    Else
                        units = GetDefaultUnits()
                    End If
                Else
                    units = UnitsValue.Undefined
                End If

            End If

        End If
    End Sub

    ' Auxiliary function to define 
    ' default Unit Value for drawing
    ' from settings concerning defaults for text conversion
    Public Function GetDefaultUnits() As UnitsValue
        Dim defaultUnit As String = My.Settings.DefaultUnit

        If defaultUnit Like StringTable.GetString183() Then
            Return UnitsValue.Feet
        ElseIf defaultUnit Like StringTable.GetString184() Then
            Return UnitsValue.Inches
        ElseIf defaultUnit Like StringTable.GetString185() Then
            Return UnitsValue.Centimeters
        ElseIf defaultUnit Like StringTable.GetString186() Then
            Return UnitsValue.Decimeters
        ElseIf defaultUnit Like StringTable.GetString187() Then
            Return UnitsValue.Millimeters
        ElseIf defaultUnit Like StringTable.GetString188() Then
            Return UnitsValue.Meters
        Else
            ' An unrecognised setting falls back to the drawing's insertion units, which may
            ' themselves be Undefined.
            Return JTBW_AutoCAD.Commons1.ThisDatabase().Insunits
        End If
    End Function

End Module
End Namespace
