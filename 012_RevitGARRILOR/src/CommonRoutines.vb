' Bridge-command helpers: the DLL path lookup returns an empty string for every name, and the
' version check shows a message and returns True.
Imports System.Windows
Imports Autodesk.Revit.UI

Public Class CommonRoutines
    Public Function GetNetworkPathForDll(ByVal myDllName As String) As String
        Dim AppToReturn As String = ""

        Return AppToReturn

    End Function ' GetNetworkPathForDll


    Public Function CheckVersionUpdate(ByVal ParameterName As String) As Boolean
        MsgBox("Entering check version.")


        Return True


    End Function ' CheckVersionUpdate

End Class  'End Common Routines
