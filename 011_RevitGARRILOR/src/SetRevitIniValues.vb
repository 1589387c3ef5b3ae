#Region "Namespaces"
Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.IO
Imports System.Security
Imports System.Security.Permissions
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Microsoft.VisualBasic
#End Region

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class SetRevitIniValues
    Implements Autodesk.Revit.UI.IExternalCommand

    ''' <summary>
    ''' Only proceeds when the user presses OK. Cancel returns success without touching any file.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim dResult As System.Windows.Forms.DialogResult
        dResult = System.Windows.Forms.MessageBox.Show("This will change the Import Lineweights DWG settings in your ini files to match the standard network settings:", "Update Ini Files", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1)
        If (dResult = Windows.Forms.DialogResult.OK) Then
            ' Each lookup rereads the network ini. A key it lacks comes back as an empty string.
            Dim LookupTableValue As String = GetValueFromNetworkIni("LookupTableLocation", revit.Application)
            Dim DataLibraryValue As String = GetValueFromNetworkIni("DataLibraryLocations", revit.Application)
            Dim ImportLineweightsValue As String = GetValueFromNetworkIni("ImportLineweightsNameDWG", revit.Application)

            '--- Revit.ini
            Dim RevitIniPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Autodesk\Revit\Autodesk Revit " & revit.Application.Application.VersionNumber & "\Revit.ini"
            ' An empty network value is not written, so the existing local setting is kept.
            If ImportLineweightsValue <> "" Then
                WriteValueToRevitIni(RevitIniPath, "ImportLineweightsNameDWG", ImportLineweightsValue)
            End If
            ' A fixed value, not read from the network file.
            If WriteValueToRevitIni(RevitIniPath, "WorksharingDisplayFrequency", "61") Then
                MsgBox("Done modifying the Revit.ini files.  Please close Revit and re-open to have the changes take affect in the interface.")
            Else
                MsgBox("The Revit.ini file was not found at " & RevitIniPath & ". No changes were made.")
            End If
        End If
        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' Replaces the first line that contains "ParameterName=" or appends one at the end of the
    ''' file. Returns False without creating anything when the file is absent.
    ''' </summary>
    Public Function WriteValueToRevitIni(ByVal IniFilePath As String, ByVal ParameterName As String, ByVal ValueToWrite As String) As Boolean
        If Dir(IniFilePath, vbNormal) <> "" Then
            ' read the values into an array
            Dim arrIniFileContents() As String
            ' declare a List to hold the contents of the arrIniFileContents array
            Dim listIniFileContents As List(Of String) = New List(Of String)
            'store the line index where the variable exists (if it exists)
            Dim intMatchLine As Integer = -1
            'read the contents of the ini file
            arrIniFileContents = System.IO.File.ReadAllLines(IniFilePath)
            ' add this array of strings to the list
            listIniFileContents.AddRange(arrIniFileContents)
            ' clear the array
            System.Array.Clear(arrIniFileContents, 0, arrIniFileContents.Length)
            ' to figure out if the variable exists, loop through the listIniFileContents list
            Dim index As Integer
            For index = 0 To listIniFileContents.Count - 1
                ' Substring match: the key can sit anywhere in the line, not only at its start,
                ' and section headers are not considered.
                If InStr(listIniFileContents(index), ParameterName & "=") > 0 Then
                    'store the line index
                    intMatchLine = index
                    ' exit the for loop
                    Exit For
                End If
            Next index
            If intMatchLine = -1 Then
                'param not found; insert into listIniFileContents list
                listIniFileContents.Insert(listIniFileContents.Count, (ParameterName & "=" & ValueToWrite))
            Else
                ' relevent line exists. update its value in the List object
                listIniFileContents(intMatchLine) = (ParameterName & "=" & ValueToWrite)
            End If
            'now write the lines back to the file
            'create an array object, copy the List object to the array
            arrIniFileContents = listIniFileContents.ToArray
            'Save file/write file/close file
            System.IO.File.WriteAllLines(IniFilePath, arrIniFileContents, System.Text.Encoding.Unicode)

            ' The whole file is rewritten as UTF-16 (Encoding.Unicode), whatever encoding it had
            ' before.
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns the text after "ParameterName=" from the network ini, or an empty string when the
    ''' file or key is missing.
    ''' </summary>
    Public Function GetValueFromNetworkIni(ByVal ParameterName As String, ByVal MyApp As Autodesk.Revit.UI.UIApplication) As String
        Dim value As String

        '--- Get the path to the network ini file
        Dim network_ini_path As String = FileRoutines.GetValueFromIni(MyApp.Application.VersionNumber & "AddinsNetworkPath")
        ' The configured path must end in a separator, because the file name is appended to it
        ' directly.
        If (network_ini_path = "") Then
            '=== Use default path if entry not found
            network_ini_path = "\\fileserver.example\Common\Standards\RevitCommittee\Tools\AddIns\Resources\" & MyApp.Application.VersionNumber & "Addins\"
        End If

        ' One user domain reads a separate values file. All others share the default one.
        If (Environment.UserDomainName.ToUpper() = "GLUMACSH") Then
            network_ini_path += "Revit ini ValuesShanghai.ini"
        Else
            network_ini_path += "Revit ini Values.ini"
        End If

        value = ""
        If Dir(network_ini_path, vbNormal) <> "" Then
            Dim arrIniFileContents() As String
            'declare a List to hold the contents of the arrIniFileContents array
            Dim listIniFileContents As List(Of String) = New List(Of String)
            'read the values into an array
            arrIniFileContents = System.IO.File.ReadAllLines(network_ini_path)
            ' add this array of strings to the list
            listIniFileContents.AddRange(arrIniFileContents)
            ' clear the array
            System.Array.Clear(arrIniFileContents, 0, arrIniFileContents.Length)
            ' to figure out if the variable exists, loop through the listIniFileContents list
            Dim index As Integer
            For index = 0 To listIniFileContents.Count - 1
                If InStr(listIniFileContents(index), ParameterName & "=") > 0 Then
                    ' Assumes the key starts the line. For "Foo=bar", Len("Foo") + 2 = 5, so Mid
                    ' returns "bar".
                    value = Mid(listIniFileContents(index), Len(ParameterName) + 2)
                    Exit For
                End If
            Next index
        End If
        Return value
    End Function
End Class
