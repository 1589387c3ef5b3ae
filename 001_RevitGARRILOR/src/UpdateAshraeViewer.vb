' Revit command that runs a separately shipped viewer library sitting beside this bridge assembly.
' The library is copied from the share path when it is missing locally, then handed to
' GetFileUpdates. It is loaded with Assembly.LoadFrom, its command type is created by full name,
' and that type's Execute is invoked with Revit's three arguments. Unlike most commands here, it
' makes no GetInquiry status check.
Imports System
Imports System.IO
Imports System.Reflection
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Events


<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)> _
Public Class UpdateAshraeViewer
    Implements IExternalCommand

    Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim NameSpaceAndCommand As String = "ADNPlugin.Revit.RMEAshraeViewer.AshraeGraphicsCommand"
        ' The local path swaps the bridge file name inside this assembly's location, so
        ' ...\2021Bridge.dll becomes ...\ADNPlugin-RMEAshraeViewer.dll in the same folder.
        Dim AddinsPath As String = GetType(UpdateAshraeViewer).Assembly.Location.Replace("2021Bridge.dll", "ADNPlugin-RMEAshraeViewer.dll")
        Dim NetworkPath As String
        Dim XCR As New CommonRoutines
        NetworkPath = XCR.GetNetworkPathForDll("ADNPlugin-RMEAshraeViewer.dll")

        ' On first use the library is copied from the share, when the share copy can be read.
        If Not File.Exists(AddinsPath) Then
            Try
                ' A failed copy is swallowed, and the existence test below decides whether to go
                ' on.
                FileCopy(NetworkPath, AddinsPath)
            Catch ex As Exception
            End Try
        End If

        ' If the library is still absent, nothing runs and Execute keeps its default return value.
        If File.Exists(AddinsPath) Then

            GetFileUpdates(AddinsPath, NetworkPath)

            ' Create the assembly instance
            Dim pAssembly As Assembly = Assembly.LoadFrom(AddinsPath)
            Dim commandName As Object = pAssembly.CreateInstance(NameSpaceAndCommand)

            ' Execute the command
            Dim args(2) As Object
            args(0) = revit
            args(1) = message
            args(2) = elements

            ' The target's message parameter is ByRef, so reflection writes its new value back
            ' into args(1), which the next line copies out. The returned Result passes through
            ' Integer on its way back.
            Execute = CInt(commandName.GetType.InvokeMember("Execute", BindingFlags.InvokeMethod, Nothing, commandName, args))
            message = CStr(args(1))
        End If
    End Function
End Class
