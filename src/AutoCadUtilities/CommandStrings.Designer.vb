Imports Text.Lookup

Namespace AutoCadUtilities
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class CommandStrings

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("myCommands", GetType(CommandStrings).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared Function GetPromptMessage() As String
            Return ResourceManager.GetString(StringTable.GetString254(), resourceCulture)
        End Function

        Friend Shared Function GetHelpMessage() As String
            Return ResourceManager.GetString(StringTable.GetString255(), resourceCulture)
        End Function

        Friend Shared Function GetTitleMessage() As String
            Return ResourceManager.GetString(StringTable.GetString256(), resourceCulture)
        End Function

        Friend Shared Function GetErrorMessage() As String
            Return ResourceManager.GetString(StringTable.GetString257(), resourceCulture)
        End Function
    End Class
End Namespace
