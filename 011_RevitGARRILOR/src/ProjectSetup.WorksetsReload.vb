' Rebuilds the worksets grid from the rows of an Excel workbook so the user can edit worksets in
' Excel and load them back. The click handler opens the workbook through the shared Excel fields
' and freezes the grids. It snapshots the current rows, replaces them with the spreadsheet rows,
' and colours in red each name that is new or has no first cell. Cleanup must mirror setup: the
' grids go back to dynamic and Excel is closed without saving, both on success and on failure. No
' change reaches the Revit model until the user applies the changes.
Option Explicit On

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI

Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.ApplicationServices

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

#Region "Excel Interop Variables and Initialization"

#End Region

    ''' <summary>
    ''' The two flags record which setup steps have finished, so the outer Catch undoes only those
    ''' steps.
    ''' </summary>
    Private Sub WorksetsReloadFromExcelButton_Click(sender As Object, e As EventArgs) Handles WorksetsReloadFromExcelButton.Click
        Dim ExcelIsOpen As Boolean = False
        Dim GridsAreStatic As Boolean = False
        Try
            Dim DocumentsFolderPath As String = System.Environment.GetFolderPath(
                System.Environment.SpecialFolder.MyDocuments)

            Dim BradeRiaFilesFolderPath As String = DocumentsFolderPath + "\BradeRia Files\"
            My.Computer.FileSystem.CreateDirectory(BradeRiaFilesFolderPath)

            Dim WorksetsFilePath As String = BradeRiaFilesFolderPath + "ManageWorksets.xlsx"
            ' A path remembered from an earlier use takes priority over the default workbook in
            ' the Documents folder.
            If Not LastUsedWorksetsFilePath = "" Then
                WorksetsFilePath = LastUsedWorksetsFilePath
            End If

            InitializeExcel(WorksetsFilePath, True, Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized, True)
            ExcelIsOpen = True

            Dim Sheet1 As Microsoft.Office.Interop.Excel.Worksheet
            For Each ws As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                If ws.Name = "Sheet1" Then
                    Sheet1 = ws
                End If
            Next
            ' When no worksheet has been chosen yet, the first worksheet in the workbook is used.
            If mExcelWorksheet Is Nothing Then
                For Each ws As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = ws
                    Exit For
                Next
            End If

            ' Grids stay static while their rows are cleared and refilled, and every later exit
            ' path restores them.
            SetDataGridViewstoStaticTemprorarily()
            GridsAreStatic = True

            Dim RowCounter As Integer = 0
            Dim ColumnCounter As Integer = 0
            Dim ColumnName As String
            Dim i = 2

            ' The key for each row is the first cell joined to the second cell, for example "A"
            ' and "Level 1" give "ALevel 1". Rows whose second cell is already red are left out,
            ' so they stay flagged after this reload.
            Dim ExistingWorksets As New List(Of String)
            For Each worksetRow As DataGridViewRow In WorksetsDataGridView.Rows
                Dim FirstCellText As String = ""
                Dim SecondCellText As String = ""
                If Not worksetRow.Cells(0).Value Is Nothing Then
                    FirstCellText = worksetRow.Cells(0).Value.ToString
                End If
                If Not worksetRow.Cells(1).Value Is Nothing Then
                    SecondCellText = worksetRow.Cells(1).Value.ToString
                End If

                If Not worksetRow.Cells(1).Style.ForeColor = System.Drawing.Color.Red Then
                    ExistingWorksets.Add(FirstCellText + SecondCellText)
                End If
            Next
            Try
                WorksetsDataGridView.Rows.Clear()
                ' Reading starts at sheet row 2 (RowCounter 0 plus i of 2), which skips a header
                ' row. It stops at the first column B cell that is Nothing, that converts to an
                ' empty string, or that throws when converted.
                While Not mExcelWorksheet.Range("B" + CStr(RowCounter + i)).Value Is Nothing
                    Dim CellText As String = ""
                    Try
                        CellText = mExcelWorksheet.Range("B" + CStr(RowCounter + i)).Value.ToString
                    Catch ex As Exception
                        Exit While
                    End Try
                    If CellText = "" Then
                        Exit While
                    End If

                    Dim FirstCellText As String = ""
                    If Not mExcelWorksheet.Range("A" + CStr(RowCounter + i)).Value Is Nothing Then
                        FirstCellText = mExcelWorksheet.Range("A" + CStr(RowCounter + i)).Value.ToString
                    Else
                        FirstCellText = ""
                    End If
                    Dim SecondCellText As String = ""
                    If Not mExcelWorksheet.Range("B" + CStr(RowCounter + i)).Value Is Nothing Then
                        SecondCellText = mExcelWorksheet.Range("B" + CStr(RowCounter + i)).Value.ToString
                    Else
                        SecondCellText = ""
                    End If

                    ' DoneInitializing is false only while a row is being added, so grid handlers
                    ' that check this flag can ignore the insert.
                    DoneInitializing = False
                    WorksetsDataGridView.Rows.Add(FirstCellText, SecondCellText)
                    DoneInitializing = True
                    RowCounter += 1
                End While
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            For Each worksetRow As DataGridViewRow In WorksetsDataGridView.Rows
                Dim FirstCellText As String = ""
                Dim SecondCellText As String = ""
                If Not worksetRow.Cells(0).Value Is Nothing Then
                    FirstCellText = worksetRow.Cells(0).Value.ToString
                End If
                If Not worksetRow.Cells(1).Value Is Nothing Then
                    SecondCellText = worksetRow.Cells(1).Value.ToString
                End If

                ' A row is red if its key was not in the snapshot, or if its first cell is empty
                ' even when the key matches. For example, a new row "B" plus "Roof" gives "BRoof",
                ' which is not in the snapshot, so it turns red.
                If Not ExistingWorksets.Contains(FirstCellText + SecondCellText) Or FirstCellText = "" Then
                    worksetRow.Cells(1).Style.ForeColor = System.Drawing.Color.Red
                End If
            Next

            ' The button colours show that the grid now differs from the model and has changes
            ' waiting.
            ManageSheetsDiscardButton.BackColor = System.Drawing.Color.LightPink
            ManageSheetsApplyChangesButton.BackColor = System.Drawing.Color.LightGreen

            SetDataGridViewsBackToDynamic()
            GridsAreStatic = False

            ' Screen updating and window visibility are restored before Excel is closed.
            mExcelApplication.ScreenUpdating = True
            For Each Window As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                Window.Visible = True
            Next
            CloseExcelWithoutSave()
            ExcelIsOpen = False

            Me.Activate()
            MsgBox("Finished reloading from Excel." + vbNewLine + vbNewLine +
                   "You must click 'Apply Changes' to affect the Revit model.", , "Finished Reload")
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Each cleanup step runs only if its matching setup step finished before the error.
            If GridsAreStatic Then
                SetDataGridViewsBackToDynamic()
            End If
            If ExcelIsOpen Then
                CloseExcelWithoutSave()
            End If
        End Try

    End Sub

End Class
