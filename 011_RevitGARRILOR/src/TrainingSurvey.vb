Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System
Imports Autodesk.Revit.UI.Selection
Imports autodesk.revit.UI.Events
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Threading
Imports System.Diagnostics

''' <summary>
''' Revit command that opens the training survey Access application straight from the network folder
''' and brings its window to the front.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)> _
Public Class TrainingSurvey
   Implements IExternalCommand

   Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long
   Private Declare Function ShowWindow Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean

   Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

      Dim TrainingSurveyFullName As String
      ' The network folder comes from the DatabasesNetworkPath INI value with the file name
      ' appended, so the value must end with a separator.
      Dim NetSurveyP As String = FileRoutines.GetValueFromIni("DatabasesNetworkPath") & "RevitTrainingSurvey.accde"

      Dim G As New GeneralTools
      G.ClearAccessWarnings()

      ' The command returns Failed when the file cannot be found. The Else branch further down
      ' runs only if the file disappears between the two checks.
      If Dir(NetSurveyP) <> "" Then
      Else
         MsgBox("Unable to connect to network survey.")
         Return Result.Failed
      End If

      If Dir(NetSurveyP) <> "" Then
         TrainingSurveyFullName = NetSurveyP
         Dim regKey As Microsoft.Win32.RegistryKey
         ' The current user's Access Security key is opened for writing, or created when absent,
         ' and its VBAWarnings value is set to 1 before launch.
         regKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\12.0\Access\Security", True)
         If regKey Is Nothing Then
            regKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\12.0\Access\Security")
         End If
         If regKey IsNot Nothing Then
            regKey.SetValue("VBAWarnings", 1)
            regKey.Close()
         End If
         Dim startInfo = New ProcessStartInfo() With {.UseShellExecute = True, .FileName = TrainingSurveyFullName}
         ' The file is opened through its shell association, as with the reference database
         ' command.
         Process.Start(startInfo)

         Thread.Sleep(500) ' Adjust the delay as needed

         ' Find the window handle by its title
         Dim accessWindowHandle As IntPtr = FindWindowByTitle("Revit Training Survey")

         ' When no window title has matched yet, this call receives IntPtr.Zero.
         SetForegroundWindow(accessWindowHandle)
      Else
         MsgBox("Could not connect to the Training Survey.  Contact Sam Carter for more information.")
         Exit Function
      End If

   End Function
   ''' <summary>
   ''' Scans every running process and returns the main window handle of the first one whose title
   ''' starts with Title. It returns IntPtr.Zero when none matches.
   ''' </summary>
   Function FindWindowByTitle(ByVal Title As String) As IntPtr
      ' Iterate through all running processes
      For Each proc As Process In Process.GetProcesses()
         ' Check if the process has a main window with the specified title
         If proc.MainWindowTitle.StartsWith(Title) Then
            Return proc.MainWindowHandle
         End If
      Next
      Return IntPtr.Zero ' Return IntPtr.Zero if the window was not found
   End Function

End Class
