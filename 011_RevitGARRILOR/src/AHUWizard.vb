' Opens a form that lives in a separate assembly next to this add-in. Execute builds that
' assembly's path from this assembly's own location and loads it by reflection. It then creates
' the named class, passing the command data, and calls its show member.
Imports Microsoft.VisualBasic
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Windows.Forms

<Attributes.Transaction(Attributes.TransactionMode.Manual), _
Attributes.Regeneration(Attributes.RegenerationOption.Manual), _
Attributes.Journaling(Attributes.JournalingMode.NoCommandData)> _
Public Class AHUWizard
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long


    Public Function Execute(ByVal revit As ExternalCommandData, _
                            ByRef message As String, _
                            ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute

        ' The path changes only when the location contains "2013AddIns.dll"; otherwise it stays
        ' this assembly's own path.
        Dim fullLibPath As String = GetType(AHUWizard).Assembly.Location.Replace("2013AddIns.dll", "2013AHUCreator.dll")
        Dim fullClassName As String = "Revit.GARRILOR.frmAHU"
        Dim AHUAssem As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(fullLibPath)
        ' The argument array {revit} picks a constructor that takes the command data, and True
        ' makes the type-name lookup case-insensitive.
        Dim objAHU As Object = AHUAssem.CreateInstance(fullClassName, True, _
                           Reflection.BindingFlags.InvokeMethod, _
                           Nothing, New Object() {revit}, Nothing, Nothing)
        ' This call is late-bound on Object, so show is resolved by name at run time.
        objAHU.show()

        Return Result.Succeeded

    End Function ' end Execute

End Class
