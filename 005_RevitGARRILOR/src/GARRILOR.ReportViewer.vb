' Shows an HTML report string in a WebBrowser control and lets the user print it or export sheets
' to a PDF file. The constructor only stores the HTML and the command data, and the page is
' written later, when the Shown event fires. Both print buttons do nothing while the browser has
' no Document. The PDF button depends on the caller having set MyDoc and MyListOfSheets first: it
' passes them to QuickClash.PrintClashSheets and then opens the file that was produced.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Drawing.Printing
Public Class ReportViewer

    Private RevitData As Autodesk.Revit.UI.ExternalCommandData
    Private StringToWrite As String
    Private DoneInitializing As Boolean = False
    Private MyApp As UIApplication
    Private MyUIDoc As UIDocument
    Public Property MyDoc As Autodesk.Revit.DB.Document
    ''' <summary>
    ''' Starts empty; fill it together with MyDoc before the clash-sheet button is pressed.
    ''' </summary>
    Public Property MyListOfSheets As New List(Of Autodesk.Revit.DB.ElementId)

    Public Sub New(ByVal ReceivedString As String, ByVal ReceivedRevitData As Autodesk.Revit.UI.ExternalCommandData)

        ' This call is required by the designer.
        InitializeComponent()

        DoneInitializing = True

        RevitData = ReceivedRevitData

        StringToWrite = ReceivedString


    End Sub

    Private Sub WriteHTML(ByVal ReceivedString As String)

        ' The control stays hidden while the old page is cleared and the new HTML is loaded, and
        ' it is shown again only after DocumentText is assigned.
        WebBrowser1.Hide()

        ' Clears WebBrowser control
        WebBrowser1.Navigate("about:blank")
        ' Without a browser engine (Mono) Document stays Nothing: the page is then only set as DocumentText.
        WebBrowser1.Document?.OpenNew(True)
        WebBrowser1.Document?.Write(ReceivedString)

        ' Load HTML into WebBrowser control
        WebBrowser1.DocumentText = ReceivedString
        WebBrowser1.Show()

    End Sub

    Private Sub PrintButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintButton.Click

        ' Without a browser engine (Mono: no Document, and no print dialogs) there is no page to print.
        If WebBrowser1.Document IsNot Nothing Then WebBrowser1.ShowPrintDialog()

    End Sub

    Private Sub PrintPreviewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintPreviewButton.Click

        If WebBrowser1.Document IsNot Nothing Then WebBrowser1.ShowPrintPreviewDialog()

    End Sub

    Private Sub ReportViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub ReportViewer_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' The HTML is loaded only here, so the string given to the constructor appears once the
        ' window has been shown.
        WriteHTML(StringToWrite)

    End Sub

    Private Sub PrintClashSheetsButton_Click(sender As Object, e As EventArgs) Handles PrintClashSheetsButton.Click

        Dim mySaveFileDialog As New SaveFileDialog

        ' D2 pads the month and day to two digits, so month 3 and day 5 give a name ending "-03-05
        ' ClashSheets.pdf".
        mySaveFileDialog.FileName = DateTime.Now.Year.ToString + "-" + DateTime.Now.Month.ToString("D2") + "-" + DateTime.Now.Day.ToString("D2") & " ClashSheets.pdf"
        mySaveFileDialog.Filter = "PDF Files|*.pdf"

        Dim MyDiaglogResult As DialogResult
        MyDiaglogResult = mySaveFileDialog.ShowDialog()
        If MyDiaglogResult = Windows.Forms.DialogResult.OK Then
            Try
                Dim MyQuickClash As New QuickClash
                MyQuickClash.PrintClashSheets(MyListOfSheets, MyDoc, mySaveFileDialog.FileName)

                ' The PDF is opened through the shell only if the export actually created the
                ' file. An exception from the export or from the launch ends up in the message box
                ' below.
                If IO.File.Exists(mySaveFileDialog.FileName) = True Then
                    Dim myProcessStartInfo As New ProcessStartInfo
                    myProcessStartInfo.UseShellExecute = True
                    myProcessStartInfo.FileName = mySaveFileDialog.FileName

                    Process.Start(myProcessStartInfo)
                End If

            Catch ex As Exception
                MsgBox("Cannot Save File: " & mySaveFileDialog.FileName & vbCrLf & "Error: " & ex.ToString)
            End Try
        ElseIf MyDiaglogResult = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

    End Sub

End Class
