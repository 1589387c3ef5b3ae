' Declares the controls and private state of a Windows Forms dialog that works against an open
' Revit document. The dialog has grid columns for views to create, either per level or once per
' project. It has nine radio buttons laid out as a three-by-three set of viewport anchor
' positions, and columns for managing existing views. Its private fields hold the Revit session
' handles, file path strings, and typed lists of views, sheets and levels. Because the class is
' partial, every field here is shared by all members of the form class and starts as Nothing until
' something assigns it.
Imports System.Security.Principal
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Rebar
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.ExternalService
Imports Autodesk.Revit.DB.Visual
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.DirectoryServices.AccountManagement


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The field name is spelled "Veiws", so any code or designer entry that refers to this column
    ''' must use that exact spelling.
    ''' </summary>
    Friend WithEvents VeiwsPerLevelSheet As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsPerProjectName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsPerProjectSubDiscipline As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Template columns one to three are combo box columns, so a cell value must match an entry in
    ''' the column's item list, or the grid raises a DataError. Template column four is a plain text
    ''' box and accepts any text.
    ''' </summary>
    Friend WithEvents ViewsPerProjectTemplate1 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ViewsPerProjectTemplate2 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ViewsPerProjectTemplate3 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ViewsPerProjectTemplate4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsPerProjectViewType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents VeiwsPerProjectSheet As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' These columns repeat the per-project set, adding a Level column and a PlaceOnSheet column in
    ''' place of the sheet column.
    ''' </summary>
    Friend WithEvents ViewsToCreateName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsToCreateLevel As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsToCreateSubDiscipline As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsToCreateTemplate1 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ViewsToCreateTemplate2 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ViewsToCreateTemplate3 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ViewsToCreateTemplate4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsToCreateViewType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ViewsToCreatePlaceOnSheet As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The nine Viewport radio buttons name the corners, edge midpoints and center of a
    ''' three-by-three grid. Windows Forms makes radio buttons mutually exclusive only among
    ''' siblings in the same parent container, so they must stay in one container to act as a single
    ''' choice.
    ''' </summary>
    Friend WithEvents ViewportMiddleCenterRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ViewportBottomRightRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ViewportBottomCenterRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ViewportBottomLeftRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ViewportMiddleRightRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ViewportMiddleLeftRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ViewportTopRightRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ViewportTopCenterRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ViewportTopLeftRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents MaximizeButton As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ColumnElementID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' The sheet number, scope box, phase, phase filter and viewport type columns are combo boxes,
    ''' so their values are limited to the item lists loaded into each column.
    ''' </summary>
    Friend WithEvents ManageViewsGridSheetNum As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ManageViewsGridScopeBox As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ScaleColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ManageViewsGridPhase As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ManageViewsGridPhaseFilter As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ManageViewsGridViewportX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ManageViewsGridViewportY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnTitleOnSheet As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ManageViewsGridViewportType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ViewTitleLineLengthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewTitleOffsetXColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewTitleOffsetYColumn As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Both selection fields hold a DataGridViewSelectedCellCollection, which is a snapshot of the
    ''' cells selected at the moment it was read. It does not follow later selection changes unless
    ''' it is read again.
    ''' </summary>
    Private selected As System.Windows.Forms.DataGridViewSelectedCellCollection
    Private selectedSheetcells As System.Windows.Forms.DataGridViewSelectedCellCollection
    Private PreviouslySelectedLink As String
    Private MyDocsPath As String
    Private BradeRiaFilesPath As String
    Private MyTemplatesFilePath As String

    'Incoming Revit Variables
    Private MyApp As Autodesk.Revit.UI.UIApplication 'returns the Revit application for the active Revit session
    Private MyUIDoc As Autodesk.Revit.UI.UIDocument 'returns the UI document associated with the active document
    Private MyDoc As Autodesk.Revit.DB.Document 'returns the revit document, which holds the project information 

    ''' <summary>
    ''' The two SetForegroundWindow declarations bind the same user32 entry point. VB overload
    ''' resolution picks between them by argument type, so an IntPtr handle such as a form's Handle
    ''' property goes to the IntPtr version.
    ''' </summary>
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

    Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Long

    ''' <summary>
    ''' ExternalCommandData is the object Revit passes to an external command. Its Application
    ''' property is the route to the UIApplication and, through it, the active UIDocument and
    ''' Document kept in the fields above.
    ''' </summary>
    Private RevitCommandData As Autodesk.Revit.UI.ExternalCommandData

    Private MyFilePath As String
    Private StatusCommandVariable As String

    'Create Views and Sheet Global variables:
    Private NewViewsToCreate As IList(Of ViewInfoToCreate)
    Private NewSheetsToCreate As IList(Of SheetInfoToCreate)
    ''' <summary>
    ''' Views and sheets are kept in separate per-level and per-project lists. The per-level lists
    ''' sit alongside the LevelsInProject list of LevelMap entries.
    ''' </summary>
    Private ViewsPerLevel As IList(Of ViewInfoToCreate)
    Private ViewsPerProject As IList(Of ViewInfoToCreate)
    Private SheetsPerLevel As IList(Of SheetInfoToCreate)
    Private SheetsPerProject As IList(Of SheetInfoToCreate)
    Private LevelsInProject As IList(Of LevelMap)
End Class
