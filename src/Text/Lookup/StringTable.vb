' The plug-in's own strings, read through StringTable by every file of the plug-in.
Namespace Text.Lookup
    ''' <summary>
    ''' Each function takes no argument and returns the same literal on every call, and because .NET
    ''' interns string literals, every call gives the same string instance. Several numbers return
    ''' identical text: "Deleted" comes from GetString116, GetString145, GetString146 and
    ''' GetString158. Editing one of them therefore leaves the others unchanged.
    ''' </summary>
    Friend NotInheritable Class StringTable

        Friend Shared Function GetString13() As String
            Return "cbPrecision"
        End Function

        Friend Shared Function GetString14() As String
            Return "Label4"
        End Function

        Friend Shared Function GetString16() As String
            Return "cmdOK"
        End Function

        Friend Shared Function GetString17() As String
            Return "OK"
        End Function

        Friend Shared Function GetString18() As String
            Return "cmdCancel"
        End Function

        Friend Shared Function GetString19() As String
            Return "Cancel"
        End Function

        Friend Shared Function GetString20() As String
            Return "Label2"
        End Function

        Friend Shared Function GetString23() As String
            Return "Label1"
        End Function

        Friend Shared Function GetString28() As String
            Return "Label3"
        End Function

        Friend Shared Function GetString30() As String
            Return "chShowUnits"
        End Function

        Friend Shared Function GetString31() As String
            Return "Show Units"
        End Function

        Friend Shared Function GetString32() As String
            Return "Label5"
        End Function

        Friend Shared Function GetString34() As String
            Return "0"
        End Function

        ''' <summary>
        ''' The abbreviations ft, in, mm, cm, dm and m (GetString35 to GetString40) come in the same
        ''' order as the long names GetString100 to GetString105. GetString106, "drawing units", has
        ''' no abbreviation among them.
        ''' </summary>
        Friend Shared Function GetString35() As String
            Return "ft"
        End Function

        Friend Shared Function GetString36() As String
            Return "in"
        End Function

        Friend Shared Function GetString37() As String
            Return "mm"
        End Function

        Friend Shared Function GetString38() As String
            Return "cm"
        End Function

        Friend Shared Function GetString39() As String
            Return "dm"
        End Function

        Friend Shared Function GetString40() As String
            Return "m"
        End Function

        Friend Shared Function GetString42() As String
            Return "cbUnits"
        End Function

        ''' <summary>
        ''' Read as .NET custom numeric formats, "0.0", "0.00" and "0.000" (GetString45 to
        ''' GetString47) round to one, two or three decimals and pad with zeros: 1.26 gives "1.3",
        ''' "1.26" and "1.260".
        ''' </summary>
        Friend Shared Function GetString45() As String
            Return "0.0"
        End Function

        Friend Shared Function GetString46() As String
            Return "0.00"
        End Function

        Friend Shared Function GetString47() As String
            Return "0.000"
        End Function

        Friend Shared Function GetString48() As String
            Return "As typed"
        End Function

        Friend Shared Function GetString49() As String
            Return ""
        End Function

        Friend Shared Function GetString57() As String
            Return "FilterGroup"
        End Function

        ''' <summary>
        ''' Help text for the field named by GetString57. GetString130 repeats the same group rule
        ''' in shorter form, alongside the number and colour rules.
        ''' </summary>
        Friend Shared Function GetString58() As String
            Return "Group names to show, separated by commas; wildcards * and ? allowed"
        End Function

        Friend Shared Function GetString59() As String
            Return "FilterNumber"
        End Function

        ''' <summary>
        ''' The range form 10-20 described here has the shape that GetString172's pattern "#*-#*"
        ''' accepts. The wildcard form 1* is a prefix pattern like "f*" and "in*" (GetString183,
        ''' GetString184).
        ''' </summary>
        Friend Shared Function GetString60() As String
            Return "Numbers, ranges (10-20) and wildcards (1*) to show, separated by commas"
        End Function

        Friend Shared Function GetString61() As String
            Return "txFilterColor"
        End Function

        ''' <summary>
        ''' These are AutoCAD's fixed colour indexes: 0 means ByBlock, 256 means ByLayer, and 1 to
        ''' 255 are palette entries, so a valid entry lies between 0 and 256.
        ''' </summary>
        Friend Shared Function GetString62() As String
            Return "Colour indexes to show (256 ByLayer, 0 ByBlock), separated by commas"
        End Function

        Friend Shared Function GetString63() As String
            Return "lbTotal"
        End Function

        ''' <summary>
        ''' Carriage return plus line feed, the Windows line break that GetString130 also uses
        ''' between its lines. Messages such as GetString163 and GetString215 begin instead with a
        ''' bare line feed, the vbLf that GetString161 returns.
        ''' </summary>
        Friend Shared Function GetString64() As String
            Return vbCrLf
        End Function

        Friend Shared Function GetString65() As String
            Return "All spot elevations in the list"
        End Function

        Friend Shared Function GetString66() As String
            Return "lbHidden"
        End Function

        Friend Shared Function GetString67() As String
            Return "Rows hidden by the filter"
        End Function

        Friend Shared Function GetString68() As String
            Return "lbNew"
        End Function

        Friend Shared Function GetString69() As String
            Return "New rows, created on OK"
        End Function

        Friend Shared Function GetString70() As String
            Return "lbDeleted"
        End Function

        Friend Shared Function GetString71() As String
            Return "Rows marked for deletion"
        End Function

        Friend Shared Function GetString72() As String
            Return "lbSelected"
        End Function

        Friend Shared Function GetString73() As String
            Return "Rows read from the drawing"
        End Function

        Friend Shared Function GetString74() As String
            Return "AdjustDatumButton"
        End Function

        Friend Shared Function GetString75() As String
            Return "Adjust Datum"
        End Function

        Friend Shared Function GetString76() As String
            Return "Add a value to the elevations of the selected rows"
        End Function

        Friend Shared Function GetString77() As String
            Return "RenumButton"
        End Function

        Friend Shared Function GetString78() As String
            Return "Renumber"
        End Function

        Friend Shared Function GetString79() As String
            Return "Number the selected rows from a starting number"
        End Function

        Friend Shared Function GetString80() As String
            Return "SpreadSheet"
        End Function

        Friend Shared Function GetString81() As String
            Return "mnuColor"
        End Function

        Friend Shared Function GetString82() As String
            Return "mnuSelectColor"
        End Function

        Friend Shared Function GetString83() As String
            Return "Select Color..."
        End Function

        Friend Shared Function GetString84() As String
            Return "mnuPopUp"
        End Function

        Friend Shared Function GetString85() As String
            Return "mnuCopy"
        End Function

        Friend Shared Function GetString86() As String
            Return "Copy"
        End Function

        Friend Shared Function GetString87() As String
            Return "mnuPaste"
        End Function

        Friend Shared Function GetString88() As String
            Return "Paste"
        End Function

        Friend Shared Function GetString89() As String
            Return "mnuZoom"
        End Function

        Friend Shared Function GetString90() As String
            Return "Zoom to Selected"
        End Function

        Friend Shared Function GetString91() As String
            Return "mnuUndo"
        End Function

        Friend Shared Function GetString92() As String
            Return "Undo"
        End Function

        Friend Shared Function GetString93() As String
            Return "ToolStripSeparator1"
        End Function

        Friend Shared Function GetString94() As String
            Return "mnuSort"
        End Function

        Friend Shared Function GetString95() As String
            Return "Sort to Original Order"
        End Function

        Friend Shared Function GetString96() As String
            Return "Group2Box"
        End Function

        Friend Shared Function GetString97() As String
            Return "Spot Elevations"
        End Function

        Friend Shared Function GetString98() As String
            Return "Label8"
        End Function

        Friend Shared Function GetString99() As String
            Return "Change units of selected:"
        End Function

        Friend Shared Function GetString100() As String
            Return "feet (ft)"
        End Function

        Friend Shared Function GetString101() As String
            Return "inches (in)"
        End Function

        Friend Shared Function GetString102() As String
            Return "millimeters (mm)"
        End Function

        Friend Shared Function GetString103() As String
            Return "centimeters (cm)"
        End Function

        Friend Shared Function GetString104() As String
            Return "decimeters (dm)"
        End Function

        Friend Shared Function GetString105() As String
            Return "meters (m)"
        End Function

        Friend Shared Function GetString106() As String
            Return "drawing units"
        End Function

        Friend Shared Function GetString107() As String
            Return "lbDesc"
        End Function

        Friend Shared Function GetString108() As String
            Return "No spot elevations selected."
        End Function

        Friend Shared Function GetString109() As String
            Return "Label9"
        End Function

        Friend Shared Function GetString110() As String
            Return "Total"
        End Function

        Friend Shared Function GetString111() As String
            Return "Label14"
        End Function

        Friend Shared Function GetString112() As String
            Return "Hidden"
        End Function

        Friend Shared Function GetString113() As String
            Return "Label12"
        End Function

        Friend Shared Function GetString114() As String
            Return "New"
        End Function

        Friend Shared Function GetString115() As String
            Return "Label10"
        End Function

        Friend Shared Function GetString116() As String
            Return "Deleted"
        End Function

        Friend Shared Function GetString117() As String
            Return "Label7"
        End Function

        Friend Shared Function GetString118() As String
            Return "Selected"
        End Function

        Friend Shared Function GetString119() As String
            Return "cbDisplay"
        End Function

        Friend Shared Function GetString120() As String
            Return "Display:"
        End Function

        Friend Shared Function GetString121() As String
            Return "Precision:"
        End Function

        Friend Shared Function GetString122() As String
            Return "Group"
        End Function

        Friend Shared Function GetString123() As String
            Return "Number"
        End Function

        Friend Shared Function GetString124() As String
            Return "GroupBox1"
        End Function

        Friend Shared Function GetString125() As String
            Return "Filter"
        End Function

        Friend Shared Function GetString126() As String
            Return "Label6"
        End Function

        Friend Shared Function GetString127() As String
            Return "Color:"
        End Function

        Friend Shared Function GetString128() As String
            Return "chFiltered"
        End Function

        Friend Shared Function GetString129() As String
            Return "Filtered"
        End Function

        ''' <summary>
        ''' Four lines joined with vbCrLf. They condense, for the Number, Group and Color filter
        ''' fields, the rules spelt out at length in GetString58, GetString60 and GetString62, and
        ''' the last line says that Enter applies a filter.
        ''' </summary>
        Friend Shared Function GetString130() As String
            Return "Number: 1,3-5,2*" & vbCrLf & "Group: wildcards, any case" & vbCrLf & "Color: index (256 ByLayer, 0 ByBlock)" & vbCrLf & "Enter applies a filter."
        End Function

        Friend Shared Function GetString131() As String
            Return "cmdAct"
        End Function

        Friend Shared Function GetString132() As String
            Return "Activate"
        End Function

        ''' <summary>
        ''' GetString133 to GetString155 form a run in which Elevation, Units, X, Y, Key, Deleted,
        ''' FullElevation, Order, Color and Scale each appear twice, and Number and Group once. The
        ''' two entries of a pair are separate functions, so they drift apart if only one is edited.
        ''' </summary>
        Friend Shared Function GetString133() As String
            Return "Number"
        End Function

        Friend Shared Function GetString134() As String
            Return "Elevation"
        End Function

        Friend Shared Function GetString135() As String
            Return "Elevation"
        End Function

        Friend Shared Function GetString136() As String
            Return "Units"
        End Function

        Friend Shared Function GetString137() As String
            Return "Units"
        End Function

        Friend Shared Function GetString138() As String
            Return "X"
        End Function

        Friend Shared Function GetString139() As String
            Return "X"
        End Function

        Friend Shared Function GetString140() As String
            Return "Y"
        End Function

        Friend Shared Function GetString141() As String
            Return "Y"
        End Function

        Friend Shared Function GetString142() As String
            Return "Group"
        End Function

        Friend Shared Function GetString143() As String
            Return "Key"
        End Function

        Friend Shared Function GetString144() As String
            Return "Key"
        End Function

        Friend Shared Function GetString145() As String
            Return "Deleted"
        End Function

        Friend Shared Function GetString146() As String
            Return "Deleted"
        End Function

        Friend Shared Function GetString147() As String
            Return "FullElevation"
        End Function

        Friend Shared Function GetString148() As String
            Return "FullElevation"
        End Function

        Friend Shared Function GetString149() As String
            Return "Order"
        End Function

        Friend Shared Function GetString150() As String
            Return "Order"
        End Function

        Friend Shared Function GetString151() As String
            Return "Color"
        End Function

        Friend Shared Function GetString152() As String
            Return "Color"
        End Function

        Friend Shared Function GetString153() As String
            Return "Press F2 or right-click to pick a colour"
        End Function

        Friend Shared Function GetString154() As String
            Return "Scale"
        End Function

        Friend Shared Function GetString155() As String
            Return "Scale"
        End Function

        Friend Shared Function GetString156() As String
            Return "frmSpotElv"
        End Function

        Friend Shared Function GetString157() As String
            Return "Spot Elevation Properties"
        End Function

        Friend Shared Function GetString158() As String
            Return "Deleted"
        End Function

        Friend Shared Function GetString159() As String
            Return "ByLayer"
        End Function

        Friend Shared Function GetString160() As String
            Return "A spot elevation could not be read or created."
        End Function

        Friend Shared Function GetString161() As String
            Return vbLf
        End Function

        ''' <summary>
        ''' Begins with a space so that a count can stand in front of it: 4 gives "4 new spot
        ''' elevations created.". GetString161 supplies a line feed that can start such a line.
        ''' </summary>
        Friend Shared Function GetString162() As String
            Return " new spot elevations created."
        End Function

        Friend Shared Function GetString163() As String
            Return vbLf & "Some spot elevations could not be created."
        End Function

        Friend Shared Function GetString164() As String
            Return vbLf & "Some rows could not be written to the drawing."
        End Function

        Friend Shared Function GetString165() As String
            Return "Elevation"
        End Function

        Friend Shared Function GetString166() As String
            Return "Number"
        End Function

        Friend Shared Function GetString167() As String
            Return "No spot elevations selected."
        End Function

        ''' <summary>
        ''' As a Visual Basic Like pattern, this matches any text that begins with 0.0000, such as
        ''' "0.0000" itself or "0.00001". A text like "0.0001" does not match.
        ''' </summary>
        Friend Shared Function GetString168() As String
            Return "0.0000*"
        End Function

        ''' <summary>
        ''' As Like patterns, "BYL*" and "BYB*" (GetString170) match texts starting with those
        ''' capitals, such as BYLAYER and BYBLOCK. Under the default Option Compare Binary, Like is
        ''' case-sensitive, so "ByLayer" from GetString159 matches only once it is upper-cased.
        ''' </summary>
        Friend Shared Function GetString169() As String
            Return "BYL*"
        End Function

        Friend Shared Function GetString170() As String
            Return "BYB*"
        End Function

        Friend Shared Function GetString171() As String
            Return "ByBlock"
        End Function

        ''' <summary>
        ''' As a Like pattern, # stands for exactly one digit and * for any run of characters. So
        ''' "10-20" and "1-5" match, while "-5" (no digit before the hyphen) and "1-" (no digit
        ''' after it) do not.
        ''' </summary>
        Friend Shared Function GetString172() As String
            Return "#*-#*"
        End Function

        Friend Shared Function GetString173() As String
            Return "Starting number for the selected rows:"
        End Function

        Friend Shared Function GetString174() As String
            Return "Renumber"
        End Function

        Friend Shared Function GetString175() As String
            Return "1"
        End Function

        Friend Shared Function GetString176() As String
            Return "Value to add to the selected elevations:"
        End Function

        Friend Shared Function GetString177() As String
            Return "Adjust Datum"
        End Function

        Friend Shared Function GetString178() As String
            Return "-"
        End Function

        Friend Shared Function GetString179() As String
            Return "Order"
        End Function

        ''' <summary>
        ''' Eight column titles separated by tabs, the same separator that GetString181 returns.
        ''' Splitting this header on GetString181 gives Number, Elevation, Units, X, Y, Group, Color
        ''' and Scale. Key, Deleted, FullElevation and Order, which have texts of their own above,
        ''' are not part of it.
        ''' </summary>
        Friend Shared Function GetString180() As String
            Return "Number" & vbTab & "Elevation" & vbTab & "Units" & vbTab & "X" & vbTab & "Y" & vbTab & "Group" & vbTab & "Color" & vbTab & "Scale"
        End Function

        Friend Shared Function GetString181() As String
            Return vbTab
        End Function

        Friend Shared Function GetString182() As String
            Return "These lines could not be pasted:"
        End Function

        ''' <summary>
        ''' As Like patterns these test only the start of a text. "f*" matches both "ft" and "feet
        ''' (ft)", and "in*" matches both "in" and "inches (in)", but with case-sensitive comparison
        ''' "Ft" or "IN" do not match.
        ''' </summary>
        Friend Shared Function GetString183() As String
            Return "f*"
        End Function

        Friend Shared Function GetString184() As String
            Return "in*"
        End Function

        Friend Shared Function GetString185() As String
            Return "*cm*"
        End Function

        Friend Shared Function GetString186() As String
            Return "*dm*"
        End Function

        Friend Shared Function GetString187() As String
            Return "*mm*"
        End Function

        ''' <summary>
        ''' "*m*" matches any text containing an m, which includes every text matched by "*cm*",
        ''' "*dm*", "*mm*" and "*km*" (GetString223) and also "centimeters (cm)". A text like "cm"
        ''' would therefore be taken as metres unless the more specific patterns are tried first.
        ''' </summary>
        Friend Shared Function GetString188() As String
            Return "*m*"
        End Function

        Friend Shared Function GetString189() As String
            Return vbLf & "Spot elevation tools loaded. Commands: SPINSERT, SPCONVERT, SPEDITPROPS, SPSETTINGS."
        End Function

        Friend Shared Function GetString190() As String
            Return "Licensed"
        End Function

        Friend Shared Function GetString191() As String
            Return ""
        End Function

        Friend Shared Function GetString192() As String
            Return ""
        End Function

        Friend Shared Function GetString193() As String
            Return "SPOTELEV"
        End Function

        Friend Shared Function GetString194() As String
            Return "SPOTELEV.dxf"
        End Function

        ''' <summary>
        ''' As a .NET custom numeric format, "0.##########" always shows at least one integer digit
        ''' and at most ten decimals, dropping trailing zeros: 12.5 gives "12.5", 3.0 gives "3" and
        ''' 0.25 gives "0.25". The point is replaced by the current culture's decimal separator.
        ''' </summary>
        Friend Shared Function GetString195() As String
            Return "0.##########"
        End Function

        Friend Shared Function GetString196() As String
            Return "JTBW_SPOTELEV"
        End Function

        Friend Shared Function GetString197() As String
            Return "Note"
        End Function

        ''' <summary>
        ''' As a Like pattern, "%*" matches any text that starts with a percent sign. GetString199
        ''' returns the same pattern from a separate function.
        ''' </summary>
        Friend Shared Function GetString198() As String
            Return "%*"
        End Function

        Friend Shared Function GetString199() As String
            Return "%*"
        End Function

        ''' <summary>
        ''' As a Like pattern, the list [Pp+-] matches a single P, p, plus or minus; the hyphen is
        ''' literal because it stands last in the list. So "+1.50", "-0.2" and "P3" match, and
        ''' "1.50" does not.
        ''' </summary>
        Friend Shared Function GetString200() As String
            Return "[Pp+-]*"
        End Function

        ''' <summary>
        ''' INSERT is the DXF entity type name of a block reference, the value given with group code
        ''' 0 in an AutoCAD selection filter.
        ''' </summary>
        Friend Shared Function GetString201() As String
            Return "INSERT"
        End Function

        Friend Shared Function GetString202() As String
            Return "SPOTELEV"
        End Function

        Friend Shared Function GetString203() As String
            Return "Select spot elevations: "
        End Function

        ''' <summary>
        ''' "&lt;OR", "&lt;AND" and their closers "AND&gt;" and "OR&gt;" (GetString207,
        ''' GetString209) are AutoCAD selection-filter operators, given with DXF group code -4. Each
        ''' opener needs its matching closer later in the same filter list. LINE and TEXT
        ''' (GetString206, GetString208) are entity type names for group code 0.
        ''' </summary>
        Friend Shared Function GetString204() As String
            Return "<OR"
        End Function

        Friend Shared Function GetString205() As String
            Return "<AND"
        End Function

        Friend Shared Function GetString206() As String
            Return "LINE"
        End Function

        Friend Shared Function GetString207() As String
            Return "AND>"
        End Function

        Friend Shared Function GetString208() As String
            Return "TEXT"
        End Function

        Friend Shared Function GetString209() As String
            Return "OR>"
        End Function

        ''' <summary>
        ''' Ends with a space and no colon, while GetString211 is ": ". A prompt built from this
        ''' text, a layer name and GetString211 therefore reads, for a layer SPOT, "Select lines and
        ''' texts on layer SPOT: ".
        ''' </summary>
        Friend Shared Function GetString210() As String
            Return "Select lines and texts on layer "
        End Function

        Friend Shared Function GetString211() As String
            Return ": "
        End Function

        ''' <summary>
        ''' ACADVER is AutoCAD's read-only system variable holding the program's version text. The
        ''' Core.Application class shown in this program holds only this variable, and its
        ''' GetSystemVariable throws for any other name, including DIMALT and DIMALTF (GetString245,
        ''' GetString246).
        ''' </summary>
        Friend Shared Function GetString212() As String
            Return "ACADVER"
        End Function

        Friend Shared Function GetString213() As String
            Return "This version of AutoCAD is not supported."
        End Function

        Friend Shared Function GetString214() As String
            Return "Spot Elevations"
        End Function

        Friend Shared Function GetString215() As String
            Return vbLf & "Spot elevation rotation lock is on."
        End Function

        Friend Shared Function GetString216() As String
            Return vbLf & "Spot elevation rotation lock is off."
        End Function

        Friend Shared Function GetString217() As String
            Return vbLf & "Editing spot elevations failed."
        End Function

        Friend Shared Function GetString218() As String
            Return vbLf & "The settings dialog could not be shown."
        End Function

        Friend Shared Function GetString219() As String
            Return "Pick a point for the spot elevation (Enter to end): "
        End Function

        ''' <summary>
        ''' Ends with a space and GetString221 begins with one, so a number placed between them
        ''' gives a prompt such as "Spot elevation 7 - name,elevation, an elevation, or S for
        ''' settings: ".
        ''' </summary>
        Friend Shared Function GetString220() As String
            Return "Spot elevation "
        End Function

        Friend Shared Function GetString221() As String
            Return " - name,elevation, an elevation, or S for settings: "
        End Function

        Friend Shared Function GetString222() As String
            Return "S"
        End Function

        Friend Shared Function GetString223() As String
            Return "*km*"
        End Function

        Friend Shared Function GetString224() As String
            Return vbLf & "Spot elevation error: "
        End Function

        Friend Shared Function GetString225() As String
            Return "."
        End Function

        Friend Shared Function GetString226() As String
            Return ","
        End Function

        Friend Shared Function GetString227() As String
            Return vbLf & "Spot elevation block file not found."
        End Function

        Friend Shared Function GetString228() As String
            Return "Starting number: "
        End Function

        ''' <summary>
        ''' Both texts begin with a space, so each needs a number in front. With counts 12 and 3
        ''' they join into "12 spot elevations converted. 3 of them have no elevation text.".
        ''' </summary>
        Friend Shared Function GetString229() As String
            Return " spot elevations converted. "
        End Function

        Friend Shared Function GetString230() As String
            Return " of them have no elevation text."
        End Function

        Friend Shared Function GetString231() As String
            Return vbLf & "A marker could not be created; conversion stopped."
        End Function

        Friend Shared Function GetString232() As String
            Return vbLf & "No old spot elevations found."
        End Function

        Friend Shared Function GetString233() As String
            Return vbLf & "Conversion of spot elevations failed."
        End Function

        Friend Shared Function GetString234() As String
            Return "Line"
        End Function

        Friend Shared Function GetString235() As String
            Return "?"
        End Function

        ''' <summary>
        ''' Name of a method on the late-bound AutoCAD application object that zooms to a window
        ''' given its lower-left and upper-right corners. The AcadApplication class shown here has a
        ''' method of this name that reads items 0 and 1 of each corner.
        ''' </summary>
        Friend Shared Function GetString236() As String
            Return "ZoomWindow"
        End Function

        ''' <summary>
        ''' As a Like pattern, [\/] is a list of two characters, backslash and slash. The pattern
        ''' therefore matches any text containing either, such as "C:\blocks" or "blocks/a".
        ''' </summary>
        Friend Shared Function GetString237() As String
            Return "*[\/]*"
        End Function

        Friend Shared Function GetString238() As String
            Return "\"
        End Function

        Friend Shared Function GetString239() As String
            Return ".dwg"
        End Function

        ''' <summary>
        ''' Preferences, Files and SupportPath name the chain of AutoCAD application properties
        ''' Preferences.Files.SupportPath. Its value is the list of support folders, separated by
        ''' semicolons.
        ''' </summary>
        Friend Shared Function GetString240() As String
            Return "Preferences"
        End Function

        Friend Shared Function GetString241() As String
            Return "Files"
        End Function

        Friend Shared Function GetString242() As String
            Return "SupportPath"
        End Function

        Friend Shared Function GetString243() As String
            Return "."
        End Function

        Friend Shared Function GetString244() As String
            Return "0."
        End Function

        ''' <summary>
        ''' DIMALT and DIMALTF are AutoCAD dimension system variables. DIMALT switches alternate
        ''' units on or off, and DIMALTF is the factor by which primary values are multiplied to
        ''' give them.
        ''' </summary>
        Friend Shared Function GetString245() As String
            Return "DIMALT"
        End Function

        Friend Shared Function GetString246() As String
            Return "DIMALTF"
        End Function

        ''' <summary>
        ''' An apostrophe, and in GetString248 one double-quote character written as a doubled quote
        ''' in the literal. These are the foot and inch marks of values like 5'6".
        ''' </summary>
        Friend Shared Function GetString247() As String
            Return "'"
        End Function

        Friend Shared Function GetString248() As String
            Return """"
        End Function

        ''' <summary>
        ''' As Like patterns, "*'*""" matches text that contains an apostrophe and ends with a
        ''' double quote, such as 5'6", which "*'*" (GetString250) also matches. "*in", "*""" and
        ''' "*ft" test only the ending, so "6in" and 6" match but "6 inches" does not.
        ''' </summary>
        Friend Shared Function GetString249() As String
            Return "*'*"""
        End Function

        Friend Shared Function GetString250() As String
            Return "*'*"
        End Function

        Friend Shared Function GetString251() As String
            Return "*in"
        End Function

        Friend Shared Function GetString252() As String
            Return "*"""
        End Function

        Friend Shared Function GetString253() As String
            Return "*ft"
        End Function

        Friend Shared Function GetString254() As String
            Return "PromptMessage"
        End Function

        Friend Shared Function GetString255() As String
            Return "HelpMessage"
        End Function

        Friend Shared Function GetString256() As String
            Return "TitleMessage"
        End Function

        Friend Shared Function GetString257() As String
            Return "ErrorMessage"
        End Function

    End Class
End Namespace
