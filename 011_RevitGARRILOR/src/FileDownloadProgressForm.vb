' Declares a Windows Forms class that has no code of its own in this file.
Imports System.Windows.Forms
Public Class FileDownloadProgressForm

End Class
