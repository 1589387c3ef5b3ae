' Helpers for the command classes: GetNetworkPathForDll returns an empty string for any name, and
' CheckVersionUpdate shows a message, then returns True.
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.IO.IsolatedStorage
Imports Autodesk.Revit.UI.Events
Public Class CommonRoutines
    Public Function GetNetworkPathForDll(ByVal myDllName As String) As String
        Return ""
    End Function

    Public Function CheckVersionUpdate(ParameterName As String) As Boolean
        MsgBox("Entering check version.")

        Return True
    End Function
End Class
