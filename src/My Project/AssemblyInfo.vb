' The two assembly attributes by which AutoCAD finds the plug-in's start and its commands.
<Assembly: Autodesk.AutoCAD.Runtime.ExtensionApplication(GetType(AutoCadUtilities.AppStartup))>
<Assembly: Autodesk.AutoCAD.Runtime.CommandClass(GetType(SelleTra.Commands))>
