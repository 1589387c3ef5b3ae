Imports System.IO
Imports System.Net

''' <summary>
''' Downloads one file from an address (http, https, ftp or file) to a path on disk. One source
''' file, compiled into the web updater (009) and the AddIns (011).
''' DownloadFile lets a failure go to the caller; DownloadFileWithProgress reports the size and
''' each block written through events and reports a failure with FileDownloadFailed instead.
''' After a failure or a stop the target file is removed, so no part-written file is left.
''' Events are raised on the thread that downloads.
''' </summary>
Public Class WebFileDownloader
    Public Event FileDownloadSizeObtained(ByVal iFileSize As Long)
    Public Event FileDownloadComplete()
    Public Event FileDownloadFailed(ByVal ex As Exception)
    Public Event AmountDownloadedChanged(ByVal iNewProgress As Long)
    Public Event FileDownloadStopped()

    ' Set by StopDownload (from another thread); it stays set, so a stop between two files
    ' also ends the next download of this object.
    Private StopRequested As Boolean

    Public Function DownloadFile(ByVal URL As String, ByVal Location As String) As Boolean
        Return Download(URL, Location, False)
    End Function

    Public Function DownloadFileWithProgress(ByVal URL As String, ByVal Location As String) As Boolean
        Try
            Return Download(URL, Location, True)
        Catch ex As Exception
            RaiseEvent FileDownloadFailed(ex)
            Return False
        End Try
    End Function

    Public Sub StopDownload()
        StopRequested = True
    End Sub

    ''' <summary>
    ''' Returns True when the whole file was written (FileDownloadComplete), False when stopped
    ''' (FileDownloadStopped).
    ''' </summary>
    Private Function Download(ByVal URL As String, ByVal Location As String, ByVal WithProgress As Boolean) As Boolean
        Dim Stopped As Boolean = False
        Try
            Dim Request As WebRequest = WebRequest.Create(URL)
            If TypeOf Request Is HttpWebRequest Then SetProxy(Request)
            Using Response As WebResponse = Request.GetResponse(), Source As Stream = Response.GetResponseStream(), Target As New FileStream(Location, FileMode.Create, FileAccess.Write)
                If WithProgress Then RaiseEvent FileDownloadSizeObtained(Response.ContentLength)
                Dim Buffer(8191) As Byte
                Dim Written As Long = 0
                Dim Count As Integer = Source.Read(Buffer, 0, Buffer.Length)
                Do While Count > 0
                    If StopRequested Then
                        Stopped = True
                        Exit Do
                    End If
                    Target.Write(Buffer, 0, Count)
                    Written += Count
                    If WithProgress Then RaiseEvent AmountDownloadedChanged(Written)
                    Count = Source.Read(Buffer, 0, Buffer.Length)
                Loop
            End Using
        Catch
            If File.Exists(Location) Then File.Delete(Location)
            Throw
        End Try
        If Stopped Then
            File.Delete(Location)
            RaiseEvent FileDownloadStopped()
            Return False
        End If
        RaiseEvent FileDownloadComplete()
        Return True
    End Function

    ''' <summary>
    ''' The proxy set in the updater's Proxy Settings ([ProxyAddress], [ProxyPort], [ProxyUser],
    ''' [ProxyPassword] in Documents\BradeRia Files\Updates\Updates2025.ini); without an address
    ''' the system proxy is used with the logged-on user's credentials.
    ''' </summary>
    Private Shared Sub SetProxy(ByVal Request As WebRequest)
        Dim IniPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\BradeRia Files\Updates\Updates2025.ini"
        Dim Address As String = FileRoutines.GetValueFromUpdateIni("ProxyAddress", IniPath)
        If Address <> "" Then
            Dim Port As String = FileRoutines.GetValueFromUpdateIni("ProxyPort", IniPath)
            If Port <> "" Then Address &= ":" & Port
            Request.Proxy = New WebProxy(Address)
            Dim User As String = FileRoutines.GetValueFromUpdateIni("ProxyUser", IniPath)
            If User <> "" Then
                Request.Proxy.Credentials = New NetworkCredential(User, FileRoutines.GetValueFromUpdateIni("ProxyPassword", IniPath))
            Else
                Request.Proxy.Credentials = CredentialCache.DefaultCredentials
            End If
        ElseIf Request.Proxy IsNot Nothing Then
            Request.Proxy.Credentials = CredentialCache.DefaultCredentials
        End If
    End Sub

    Public Shared Function FormatFileSize(ByVal Size As Long) As String
        If Size < 1024 Then
            Return Size & " bytes"
        ElseIf Size < 1024L * 1024 Then
            Return (Size / 1024).ToString("0.00") & " KB"
        ElseIf Size < 1024L * 1024 * 1024 Then
            Return (Size / 1024 / 1024).ToString("0.00") & " MB"
        Else
            Return (Size / 1024 / 1024 / 1024).ToString("0.00") & " GB"
        End If
    End Function
End Class
