Imports System.ComponentModel
Imports System.IO
Imports DataTable = System.Data.DataTable
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel.XlDirection

Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    Private WithEvents ReadRangeDataBackgroundWorker As BackgroundWorker

    ''' <summary>
    ''' Runs on the BackgroundWorker's thread. It splits GlobalExcelRange into row blocks, converts
    ''' each block on its own delegate thread, and blocks until every one has signalled.
    ''' </summary>
    Private Function ReadRangeDataBackgroundWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) As Object(,) _
        Handles ReadRangeDataBackgroundWorker.DoWork
        'This function should run in a different thread than the UI thread.
        'It converts an Excel Range to a list of Drawing Commands (to be dealt with in the UI thread)
        'This way, multiple threads can work on different ranges, with the results aggregated later.

        Dim Results As Object(,)


        'Also, we declare a list of which threads still are running

        Dim ListOfWaitHandles As New List(Of System.Threading.WaitHandle)
        Dim ListOfResults As New List(Of IAsyncResult)

        Dim ListOfRanges As New List(Of Microsoft.Office.Interop.Excel.Range)

        'This code from https://msdn.microsoft.com/en-us/library/kzcfw577(v=vs.110).aspx

        Dim RowsTotal As Integer = GlobalExcelRange.Rows.Count
        Dim AmountOfCoresToUse As Integer
        ' Uses at most 8 blocks, and never more blocks than rows, so each block can get at least
        ' one row.
        If RowsTotal < NumberOfThreadsToUse Then
            AmountOfCoresToUse = RowsTotal
        Else
            AmountOfCoresToUse = NumberOfThreadsToUse
        End If

        Dim subRange As Microsoft.Office.Interop.Excel.Range

        Dim startRow As Integer = 1
        Dim stopRow As Integer
        Dim columnCount As Integer = GlobalExcelRange.Columns.Count
        For I = 1 To AmountOfCoresToUse
            ' Every block gets Ceiling(RowsTotal / blocks) rows. For example, 20 rows in 8 blocks
            ' gives 3 rows each: 1-3, 4-6, and so on up to 19-21, which is capped to 19-20.
            stopRow = startRow - 1 + Math.Ceiling(RowsTotal / AmountOfCoresToUse)
            If stopRow > RowsTotal Then stopRow = RowsTotal
            ' Skips a block that would start past the last row. In the 20-row example, the eighth
            ' block would start at row 21, so only 7 ranges are queued.
            If startRow <= stopRow Then
                subRange = GlobalExcelRange.Worksheet.Range(GlobalExcelRange.Cells(startRow, 1),
                                                            GlobalExcelRange.Cells(stopRow, columnCount))
                ListOfRanges.Add(subRange)
            End If
            ' The next block starts right after this one, so the blocks cover every row once with
            ' no overlap.
            startRow = stopRow + 1
        Next

        For Each CurrentRange In ListOfRanges
            'Let's start the thread!


            Dim GetDrawingCommandsFromExcelRangeMultiThreadWorker As _
                New GetDrawingCommandsFromExcelRangeMultiThreadDelegate(AddressOf GetDrawingCommandsFromExcelRange)

            'declare thread as WaitHandle
            Dim GetDrawingCommandsFromExcelRangeMultiThreadWorkerAsyncHandle As IAsyncResult =
                GetDrawingCommandsFromExcelRangeMultiThreadWorker _
                    .BeginInvoke(CurrentRange, True, GlobalXLImportOptions, Nothing,
                                 GetDrawingCommandsFromExcelRangeMultiThreadWorker)
            ListOfResults.Add(GetDrawingCommandsFromExcelRangeMultiThreadWorkerAsyncHandle)
            ' WaitAll accepts at most 64 handles. The cap of 8 keeps this list well below that.
            ListOfWaitHandles.Add(GetDrawingCommandsFromExcelRangeMultiThreadWorkerAsyncHandle.AsyncWaitHandle)

        Next


        'Wait until all threads are finished
        System.Threading.WaitHandle.WaitAll(ListOfWaitHandles.ToArray())
        ' A block's handle is set before a completion callback would run, so the blocks are collected
        ' here: all are in the list before the worker completes, and a block's error ends the worker.
        ListOfResults.ForEach(AddressOf CurrentThreadIsDone)


    End Function

    Private Sub ReadRangeDataBackgroundWorker_ProgressChanged(ByVal sender As System.Object,
                                                              ByVal e As System.ComponentModel.ProgressChangedEventArgs) _
        Handles ReadRangeDataBackgroundWorker.ProgressChanged

        'It seems that this event is not used currently.

    End Sub


    Private Sub ReadRangeDataBackgroundWorker_RunWorkerCompleted(ByVal sender As System.Object,
                                                                 ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
        Handles ReadRangeDataBackgroundWorker.RunWorkerCompleted
        ' Raised on the thread that started the worker, after DoWork has returned.
        CompletedAllThreads = True
    End Sub

    ''' <summary>
    ''' Runs on the worker's thread once every block is done, once per block, in row order.
    ''' </summary>
    Private Sub CurrentThreadIsDone(ar As IAsyncResult)
        'source: https://msdn.microsoft.com/en-us/library/hcf1s592(v=vs.100).aspx

        'Grab the delegate object and call endinvoke
        Dim worker As GetDrawingCommandsFromExcelRangeMultiThreadDelegate =
                CType(ar.AsyncState, GetDrawingCommandsFromExcelRangeMultiThreadDelegate)


        ' EndInvoke returns that block's commands. It also rethrows any exception raised inside
        ' GetDrawingCommandsFromExcelRange.
        Dim ReceivedDrawingCommands As List(Of DrawingCommand) = worker.EndInvoke(ar)


        'Lock the list of Excel Drawing Commands to protect the thread-unsafe list
        SyncLock _lockObject

            'Add Drawing Commands to global list
            If ReceivedDrawingCommands IsNot Nothing Then
                ' Blocks are appended whole, in row order.
                For Each DrawingCom As DrawingCommand In ReceivedDrawingCommands
                    GlobalListOfDrawingCommands.Add(DrawingCom)
                Next
            End If

        End SyncLock


    End Sub

    ''' <summary>
    ''' This is the main Form for running the bulk of this program
    ''' </summary>
    Public Sub New(ReceivedApp As Autodesk.Revit.UI.UIApplication)
        Me.MyApp = ReceivedApp
        MyUIDoc = Me.MyApp.ActiveUIDocument
        MyDoc = Me.MyApp.ActiveUIDocument.Document

        ' This call is required by the designer.
        DoneInitializing = False
        InitializeComponent()
        ' DoneInitializing is False only while the designer builds the controls.
        DoneInitializing = True

        RunStartupTasks()

    End Sub


    Public Sub New(RevitData As Autodesk.Revit.UI.ExternalCommandData)
        Me.revit = RevitData
        Me.MyApp = Me.revit.Application
        MyUIDoc = Me.MyApp.ActiveUIDocument
        MyDoc = Me.MyApp.ActiveUIDocument.Document

        ' This call is required by the designer.
        DoneInitializing = False
        InitializeComponent()
        DoneInitializing = True

        RunStartupTasks()

    End Sub

    Private Sub RunStartupTasks()

        Dim DraftXLFilePath As String = GetDraftXLFilePath()


        RefreshDataGridWithProjectFiles(DraftXLFilePath)


        ' Presets a 7/64 font fraction for two particular user domains. The .ini values loaded
        ' below are applied later and override it.
        If Environment.UserDomainName.ToUpper().Contains("GARNETRA") Or Environment.UserDomainName.ToUpper() = "TT" Then
            Me.FontSizeNumeratorBox.Text = 7
            Me.FontDenominatorTextBox.Text = 64
        End If


        ' Lists every Lines subcategory in the model in all three line style boxes.
        For Each CurrentLineSubCat As Autodesk.Revit.DB.Category In MyDoc.Settings.Categories(
           Autodesk.Revit.DB.BuiltInCategory.OST_Lines).SubCategories
            ThickLineStyleComboBox.Items.Add(CurrentLineSubCat.Name)
            MediumLineStyleComboBox.Items.Add(CurrentLineSubCat.Name)
            ThinLineStyleComboBox.Items.Add(CurrentLineSubCat.Name)

        Next

        ' These are the fallback names. Saved settings below replace them when present.
        ThickLineStyleComboBox.Text = "Wide Lines"
        MediumLineStyleComboBox.Text = "Medium Lines"
        ThinLineStyleComboBox.Text = "Thin Lines"

        'Here, we load the default settings

        Dim DocumentsDirectory As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Dim BradeRiaDir As String = DocumentsDirectory & "\BradeRia Files\"
        Dim BradeRiaSettingsFile As String = BradeRiaDir & "RFSettings.ini"


        If System.IO.File.Exists(BradeRiaSettingsFile) Then
            Try


                Dim RFSettings As String = ReadValueFromIni("DraftXLSettings", BradeRiaSettingsFile)


                ' The settings are tab-separated, in this order: font size, numerator,
                ' denominator, units, cell width, cell height, text box width, view scale, thin
                ' style, thick style, shading, colors, medium style, read-only.
                If RFSettings <> "" Then
                    Dim RFSettingsArray As String()
                    RFSettingsArray = RFSettings.Split(vbTab)

                    ' Fields 0 to 10 are required. If one is missing, the outer Catch shows the
                    ' message box, and any fields assigned before the failure stay set.
                    ExcelFontSizeTextBox.Text = RFSettingsArray(0)
                    FontSizeNumeratorBox.Text = RFSettingsArray(1)
                    FontDenominatorTextBox.Text = RFSettingsArray(2)
                    InchesVsMmComboBox.Text = RFSettingsArray(3)
                    CellWidthScaleTextBox.Text = RFSettingsArray(4)
                    CellHeightTextBox.Text = RFSettingsArray(5)
                    TextBoxWidthTextBox.Text = RFSettingsArray(6)
                    ViewScaleFactorTextBox.Text = RFSettingsArray(7)
                    ThinLineStyleComboBox.Text = RFSettingsArray(8)
                    ThickLineStyleComboBox.Text = RFSettingsArray(9)
                    ' Converts the text to Boolean, so it must read True or False. Any other text
                    ' falls through to the outer Catch.
                    UseExcelShadingCheckBox.Checked = RFSettingsArray(10)

                    ' Fields 11 to 13 may be absent in shorter settings lines. Each one has its
                    ' own Try, so a missing field leaves the rest of the load intact.
                    Try
                        UseExcelColorsCheckBox.Checked = RFSettingsArray(11)
                    Catch ex As Exception
                        UseExcelColorsCheckBox.Checked = False
                    End Try

                    Try
                        ' An empty field keeps "Medium Lines".
                        If RFSettingsArray(12) <> "" Then MediumLineStyleComboBox.Text = RFSettingsArray(12)
                    Catch ex As Exception
                    End Try

                    Try
                        OpenFilesReadOnlyCheckBox.Checked = RFSettingsArray(13)
                    Catch ex As Exception
                        OpenFilesReadOnlyCheckBox.Checked = False
                    End Try
                    ' The saved default sets the box that every open reads.
                    CheckBoxOpenReadOnly.Checked = OpenFilesReadOnlyCheckBox.Checked

                End If
            Catch ex As Exception
                MsgBox("Error reading default values from .ini", , "Error reading file")
            End Try

        End If


        ' Must run after the .ini load so the import options match what the boxes show. The worker
        ' threads read GlobalXLImportOptions.
        SetGlobalXLImportOptionsFromBoxes()

    End Sub

    Private Sub SetGlobalXLImportOptionsFromBoxes()
        GlobalXLImportOptions.FontSize = ExcelFontSizeTextBox.Text
        GlobalXLImportOptions.FontSizeNumerator = FontSizeNumeratorBox.Text
        GlobalXLImportOptions.FontDenominator = FontDenominatorTextBox.Text
        GlobalXLImportOptions.InchesVsMm = InchesVsMmComboBox.Text
        GlobalXLImportOptions.CellWidthScale = CellWidthScaleTextBox.Text
        GlobalXLImportOptions.CellHeight = CellHeightTextBox.Text
        GlobalXLImportOptions.TextBoxWidth = TextBoxWidthTextBox.Text
        GlobalXLImportOptions.ViewScaleFactor = ViewScaleFactorTextBox.Text
        GlobalXLImportOptions.ThinLineStyle = ThinLineStyleComboBox.Text
        GlobalXLImportOptions.ThickLineStyle = ThickLineStyleComboBox.Text
        GlobalXLImportOptions.UseExcelShading = UseExcelShadingCheckBox.Checked
        GlobalXLImportOptions.UseExcelColors = UseExcelColorsCheckBox.Checked
        GlobalXLImportOptions.MediumLineStyle = MediumLineStyleComboBox.Text
    End Sub

    Private HasCancelled As Boolean = False

    Private ListOfTextElementsToMove As New List(Of TextElementToMove)

    Private ListOfExcelNamedRanges As New List(Of String)
    Private ListOfExcelSheets As New List(Of String)


    ''' <summary>
    ''' Filled by CurrentThreadIsDone from several threads at once. Add to it only inside SyncLock
    ''' _lockObject.
    ''' </summary>
    Private GlobalListOfDrawingCommands As New List(Of DrawingCommand)

End Class
