' Runs the add-in's startup and shutdown when AutoCAD loads and unloads the extension. On load,
' Run first activates the license, then applies the rotation lock from SelleTra.Commands, then
' writes a startup message to the editor. Licensing builds one shared License object from the
' application folder, the stored code from settings, the assembly's product name and version, and
' AutoCAD's COM application. The helper libraries are activated with the same key string passed to
' the license.
Imports Text.Lookup

Namespace AutoCadUtilities
Friend Class AppStartup
    Implements Autodesk.AutoCAD.Runtime.IExtensionApplication

    ''' <summary>
    ''' AutoCAD calls this once when the assembly is loaded, so every startup step runs through Run.
    ''' </summary>
    Public Sub Initialize() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Initialize
        Run()
    End Sub

    Public Sub Terminate() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Terminate
        Reset()
    End Sub

    ''' <summary>
    ''' Shared license instance, created by ActivateLicense during Run and kept for the life of the
    ''' session.
    ''' </summary>
    Public Shared License As FENROTOR_World.License

    Public Shared Sub Reset()
    End Sub

    Public Shared Sub Run()
        ActivateLicense()
        SelleTra.Commands.ApplyRotationLock()
        ' The editor can be Nothing when no document is open at load time, so the startup message
        ' is written only when an editor exists.
        If JTBW_AutoCAD.Commons1.ThisEditor IsNot Nothing Then
            JTBW_AutoCAD.Commons1.ThisEditor.WriteMessage(StringTable.GetString189())
        End If
    End Sub

    Friend Shared Function GetStatusText() As String
        Return StringTable.GetString190()
    End Function

    Friend Shared Sub ActivateLicense()

        Call JTBW_AutoCAD.Xdata_Functions.Activate(StringTable.GetString191())

        ' Product name and version come from this executing assembly's attributes, through
        ' GetAssemblyInfo, and the path comes from the add-in's own folder.
        License = FENROTOR_World.License.NewLicense(New FENROTOR_World.LicenseOptions With {
            .AppPath = My.Application.Info.DirectoryPath,
            .iCode = My.Settings.MyCode,
            .ProductName = GetAssemblyInfo().ProductName,
            .ProductVersion = GetAssemblyInfo().Version,
            .AcadAppCOM = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication,
            .SpecialKey = StringTable.GetString192(),
            .TrialLimit = 700,
            .TrialMode = FENROTOR_World.License.TrialMode.Days}, StringTable.GetString191())

        Call JTBW_AutoCAD.Commons1.Activate(StringTable.GetString191())
        Call JTBW_AutoCAD.Commons2.Activate(StringTable.GetString191())
        Call JTBW_AutoCAD.Xdata_Functions.Activate(StringTable.GetString191())

    End Sub

    Friend Shared Function GetAssemblyInfo() As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
    End Function

End Class

End Namespace
