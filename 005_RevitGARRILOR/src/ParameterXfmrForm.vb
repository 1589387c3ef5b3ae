' Holds one part of a Windows Forms dialog that works on a Revit model through the
' ExternalCommandData handed to its constructor. It declares the dialog's controls and the state
' fields the form's handlers share, such as error tracking, element lists, location lists and
' linked documents. Helpers here pause and double-buffer the locations grid during bulk updates
' and find a running process's window by title. The constructor stores the Revit data, builds the
' designer controls, pre-checks the purge list and then sets the initialization flag.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms


Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents ButtonMoveClosest As System.Windows.Forms.Button
    Friend WithEvents CheckBoxMoveClosestMoveClosestGUID As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMoveClosestZ As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMoveClosestY As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMoveClosestX As System.Windows.Forms.CheckBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxMoveClosestUnits As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxMoveClosestDistance As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxMoveClosestModel As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxMoveClosestCategory As System.Windows.Forms.ComboBox
    Friend WithEvents CheckClashesButton As System.Windows.Forms.Button
    Friend WithEvents CreateNewTypesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ExportToCSVButton As System.Windows.Forms.Button
    Friend WithEvents ModelExportButton As System.Windows.Forms.Button
    Friend WithEvents UseNewCreationParametersRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents UseTemplateElementsButton As System.Windows.Forms.Button
    Friend WithEvents MultiSchedLabel As System.Windows.Forms.Label
    Friend WithEvents ClashViewButton As System.Windows.Forms.Button

    Dim CheckString As String = ""
    Dim ErrorString As String = ""
    ''' <summary>
    ''' Fixed array bounded 0 To 500, so it holds 501 entries.
    ''' </summary>
    Dim ErrorFamilies(0 To 500) As String
    Dim errorCount As Integer = 0
    Dim TypeName As String = ""
    Dim FamilyName As String = ""
    ''' <summary>
    ''' Becomes True only as the constructor's final step, after designer setup and purge-list
    ''' checking are complete.
    ''' </summary>
    Dim FinishedInitializing As Boolean = False
    ''' <summary>
    ''' Assigned before InitializeComponent, so it is already set while the designer builds the
    ''' controls.
    ''' </summary>
    Dim RevitData As ExternalCommandData

    Dim ElementsToModifyList As List(Of Element) = New List(Of Element)
    Dim LinkedElementsToModify As ElementSet = New ElementSet
    Dim InstanceErrorsList As New List(Of String)

    Private DebugID As String = ""


    Private WithEvents TransferArrayBackgroundWorker As BackgroundWorker

#Region "Variables"
    Dim HasChangedColor As Boolean = False
    Dim LastUsedExportFilePath As String = ""
    Dim HTMLShortName As String = ""
    Dim DontRunRefresh As Boolean = False
    Dim ExportGeometryFile As Boolean = False
    Dim ListOfLinkedDocs As DocumentSet = New DocumentSet               'List of all Linked Documents
    Dim ListOfLocationInformation As List(Of ParameterXfmrForm.LocationInformation) = New List(Of LocationInformation)
    Dim OriginalListOfLocationInformation As List(Of ParameterXfmrForm.LocationInformation) = New List(Of LocationInformation)
    Dim AllProjectCategoriesList As List(Of String) = New List(Of String)
    Dim ListOfElementsToConnect As List(Of ElementToConnect) = New List(Of ElementToConnect)
    Dim ListofDocumentsWithRooomSpaceLists As List(Of DocumentWithRooomSpaceLists) = New List(Of DocumentWithRooomSpaceLists)
    Dim ExportingToCSV As Boolean = False
    Dim OperatingUnit As String = ""

    Private TextPropertyVariable As String

    Private ReadOnly _lockObject As Object = New Object()

    ''' <summary>
    ''' Stays Nothing during InitializeComponent and is reset to an empty string right after it in
    ''' the constructor.
    ''' </summary>
    Public Property TextProperty() As String
        Get
            Return TextPropertyVariable
        End Get
        Set(ByVal value As String)
            TextPropertyVariable = value
        End Set
    End Property

#End Region

#Region "Format DataGridView to prevent Flickering"
    ''' <summary>
    ''' DoubleBuffered is a protected member of Control, so it can only be reached from outside
    ''' through reflection with the Instance and NonPublic flags; turning it on draws the grid
    ''' off-screen to cut flicker.
    ''' </summary>
    Private Sub SetDataGridViewBuffer(MyDataGridView As DataGridView)
        Dim dgvType As Type = MyDataGridView.GetType()
        Dim pi As System.Reflection.PropertyInfo = dgvType.GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        pi.SetValue(MyDataGridView, True, Nothing)
    End Sub

    ''' <summary>
    ''' Meant to wrap bulk grid updates together with SetDataGridViewsBackToDynamic: layout is
    ''' suspended and column auto-sizing is switched off, so adding rows does not re-measure the
    ''' columns each time.
    ''' </summary>
    Private Sub SetDataGridViewstoStaticTemprorarily()
        DataGridViewLocations.SuspendLayout()
        DataGridViewLocations.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(DataGridViewLocations)

    End Sub


    ''' <summary>
    ''' Does not undo double buffering; only layout and column sizing return. AllCells sizes each
    ''' column to fit every cell, header included.
    ''' </summary>
    Private Sub SetDataGridViewsBackToDynamic()
        DataGridViewLocations.ResumeLayout()
        DataGridViewLocations.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

    End Sub

#End Region

#Region "Launch Form"
    ''' <summary>
    ''' Walks every running process and returns the main window handle of the first one whose title
    ''' contains the given text, using a case-sensitive match.
    ''' </summary>
    Public Function FindWindowByTitle(ByVal Title As String) As IntPtr
        Dim pList() As System.Diagnostics.Process = System.Diagnostics.Process.GetProcesses()

        For Each p As System.Diagnostics.Process In pList
            If p.MainWindowTitle.Contains(Title) Then
                Return p.MainWindowHandle
            End If
        Next

        ' Nothing converts to IntPtr.Zero, which the caller receives when no title matches.
        Return Nothing
    End Function


    Public Sub New(ByVal revit As ExternalCommandData)
        RevitData = revit
        ' InitializeComponent call is required by Windows Form Designer.
        InitializeComponent()
        TextPropertyVariable = ""

        Dim I As Integer

        ' Items whose text differs from the excluded name by even its case get checked; that one
        ' item keeps its designer state.
        For I = 0 To PurgeItemsListBox.Items.Count - 1
            If PurgeItemsListBox.Items(I).ToString() <> "Ceiling Plans" Then 'Skip this one since it hangs things up
                PurgeItemsListBox.SetItemChecked(I, True)
            End If


        Next

        FinishedInitializing = True

    End Sub


#End Region

End Class
