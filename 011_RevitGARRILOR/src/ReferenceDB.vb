Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System
Imports System.Text
Imports Autodesk.Revit.UI.Selection
Imports autodesk.revit.UI.Events
Imports System.Diagnostics
Imports System.IO
Imports System.Threading

''' <summary>
''' Revit command that keeps a local copy of the reference Access database under the user's
''' Documents folder, refreshes it from the network when needed, and opens it.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)> _
Public Class ReferenceDB
   Implements IExternalCommand

   Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long
   Private Declare Function ShowWindow Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean

   Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

      Dim G As New GeneralTools
      G.ClearAccessWarnings()

      Dim Path As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
      Dim Path2 As String = Path & "\BradeRia Files\"
      ' CreateDirectory succeeds when the folder already exists, so this runs on every launch.
      My.Computer.FileSystem.CreateDirectory(Path2)

      ' Marker file: its presence means a network copy has been made at least once. Its contents
      ' are never read.
      Dim DBUpdate As String = Path2 & "DBUpdate1.dat"
      Dim db As String = Path2 & "RevitReferenceDB.accde"
      Dim LocalDB As String = "C:\Revit\Common\RevitReferenceDB.accde"
      Dim Netdb As String = ""

      ' A copy at the fixed local path is deleted when present. If the delete fails, the error is
      ' ignored and the command goes on.
      If Dir(LocalDB) <> "" Then
         Try
            File.Delete(LocalDB)
         Catch ex As Exception
            Dim S As String = ""
         End Try
      End If

      Dim ADate As Date

      ' Compare gives -1 when the local copy was last written before the cutoff date. That sets
      ' NewerThan to True and forces a refresh despite the name.
      Dim NewerThan As Boolean = False
      If Dir(db) <> "" Then
         Dim dbInfo As New FileInfo(db)
         ADate = dbInfo.LastWriteTime
         Dim CreationDate As New DateTime(2023, 4, 25)
         Dim CompVal As Integer = DateTime.Compare(ADate, CreationDate)
         If CompVal <> -1 Then
         Else
            NewerThan = True
         End If

      End If

      ' The empty branch keeps the local copy. Keeping it needs the copy and the marker to both
      ' exist and the copy to be no older than the cutoff; every other case copies from the
      ' network.
      If Dir(db) <> "" And Dir(DBUpdate) <> "" And NewerThan = False Then

      Else

         ' The folder comes from the DatabasesNetworkPath INI value, with the file name appended
         ' directly. The value must therefore end with a path separator.
         Netdb = FileRoutines.GetValueFromIni("DatabasesNetworkPath") & "RevitReferenceDB.accde"
         If Dir(Netdb) <> "" Then
            Try
            FileCopy(Netdb, db)
            ' The marker is written only after a successful copy, and only when it does not exist
            ' yet.
            If Dir(DBUpdate) = "" Then
               Dim FileName As String = DBUpdate
               Dim fs As New FileStream(FileName, FileMode.Create, FileAccess.Write)
               Dim sw As New StreamWriter(fs, System.Text.Encoding.Unicode)
               sw.WriteLine("RevitRefDB")
               sw.Close()

            End If
            Catch ex As Exception
               ' The local copy is in use; keep using the existing one
            End Try
         End If

      End If

      ' This also covers the case where the network copy failed but an earlier local copy still
      ' exists.
      If Dir(db) <> "" Then

         ' UseShellExecute opens the file with whatever application is associated with its
         ' extension.
         Dim startInfo = New ProcessStartInfo() With {.UseShellExecute = True, .FileName = db}
         Process.Start(startInfo)

         ' The half-second wait gives the window time to appear. If it has not appeared yet, the
         ' lookup below returns IntPtr.Zero.
         Thread.Sleep(500) ' Adjust the delay as needed

         ' Find the window handle by its title
         Dim accessWindowHandle As IntPtr = FindWindowByTitle("RevitReferenceDB")

         SetForegroundWindow(accessWindowHandle)

      Else

         MsgBox("Could not find the reference database on your computer or the network drive.  Contact Sam Carter for more information.")
         Exit Function

      End If

   End Function

   ''' <summary>
   ''' Scans every running process and returns the main window handle of the first one whose title
   ''' starts with Title, using a case-sensitive, culture-sensitive StartsWith. It returns
   ''' IntPtr.Zero when none matches.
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
