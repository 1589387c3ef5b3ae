' Declares a Windows Forms form. Its fields hold the form's grids, list boxes, labels, buttons,
' grid columns, progress bar and tooltip. Further fields keep session state: Revit command data,
' the application, UI document and document handles, a document set, an element set, file-path
' strings and Excel interop objects. The control fields are declared WithEvents, so Handles
' clauses can bind to their events. The other fields have no initializer, so they stay Nothing
' until assigned, and any member that reads them must run after that assignment.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.UI.Selection
Imports System.Runtime.InteropServices.CallingConvention
Imports System.Windows.Forms
Imports Autodesk.Revit.Exceptions
Imports Microsoft.Office.Interop
Imports System.Object
Imports System.ComponentModel
Imports System.DirectoryServices.AccountManagement
Imports System.Collections
Imports System.Transactions
Imports System.Runtime.CompilerServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PSched2

#Region "Initialization"
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Handles clauses refer to these WithEvents fields by name, so renaming one means changing
    ''' every Handles clause and designer reference that uses it.
    ''' </summary>
    Friend WithEvents ProjectReviewParamenterDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents ProjectReviewScheduledParametersListBox As System.Windows.Forms.ListBox
    Friend WithEvents ProjectReviewFamiliesListBox As System.Windows.Forms.ListBox
    Friend WithEvents ProjectReviewSchedulesListbox As System.Windows.Forms.ListBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    ''' <summary>
    ''' A combo-box column limits each cell to the items in its list, while a text-box column
    ''' accepts free text, so changing a column's type changes what a cell may hold.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewComboBoxColumn1 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Family As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewComboBoxColumn2 As DataGridViewComboBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewComboBoxColumn3 As DataGridViewComboBoxColumn
    Friend WithEvents MissingGrid_ParamToReplace As DataGridViewComboBoxColumn
    Friend WithEvents DataGridViewComboBoxColumn5 As DataGridViewComboBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As DataGridViewTextBoxColumn
    Friend WithEvents RemoveParamFromMissingListButton As Button
    Friend WithEvents FixMissingParametersButton As Button
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents ProgressCancelButton As Button
    Friend WithEvents NoMissingLabel As Label
    Friend WithEvents FoundMissingLabel As Label
    Friend WithEvents WatchVideoButton As Button
    Friend WithEvents RenameButton As Button
    Friend WithEvents SelectedParamsShowDetailsCheckBox As CheckBox
    Friend WithEvents SPListName As DataGridViewTextBoxColumn
    Friend WithEvents SPListDataType As DataGridViewTextBoxColumn
    Friend WithEvents SPListGUID As DataGridViewTextBoxColumn
    Friend WithEvents SPListValue As DataGridViewTextBoxColumn
    Friend WithEvents SPListFormula As DataGridViewTextBoxColumn
    Friend WithEvents ShowDetailsSPListCheckBox As CheckBox
    Friend WithEvents Label12 As Label
    Friend WithEvents DeleteTemplateButton As Button
    Friend WithEvents DeleteFromFamButton As Button
    ''' <summary>
    ''' A ToolTip component shows hover text only for controls that have been given text through it.
    ''' </summary>
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents LanguageOptionsButton As Button
    Friend WithEvents CheckBoxCreateIfReplacementDoesntExist As CheckBox
    Friend WithEvents ViewUserGuideButton As Button
    ''' <summary>
    ''' A grid's column index comes from the order in which columns are added to it, not from the
    ''' order in which they are declared here.
    ''' </summary>
    Friend WithEvents ParamName As DataGridViewTextBoxColumn
    Friend WithEvents ParamInstanceType As DataGridViewComboBoxColumn
    Friend WithEvents ParamGroupUnder As DataGridViewComboBoxColumn
    Friend WithEvents ParamDataType As DataGridViewTextBoxColumn
    Friend WithEvents ParamSource As DataGridViewTextBoxColumn
    Friend WithEvents ParamSPGroupName As DataGridViewTextBoxColumn
    Friend WithEvents ParamGUID As DataGridViewTextBoxColumn
    Friend WithEvents ParamVisible As DataGridViewComboBoxColumn
    Friend WithEvents ParamParamToReplace As DataGridViewComboBoxColumn
    Friend WithEvents ParamMapToElecConnector As DataGridViewComboBoxColumn
    Friend WithEvents Data As DataGridViewTextBoxColumn
    Friend WithEvents Formula As DataGridViewTextBoxColumn
    Friend WithEvents ToolTipColumn As DataGridViewTextBoxColumn
    Friend WithEvents UserModifiableColumn As DataGridViewComboBoxColumn

    ''' <summary>
    ''' This collection stays Nothing until something assigns it, so any code that reads it must
    ''' first check for Nothing.
    ''' </summary>
    Dim selected As DataGridViewSelectedCellCollection
    ''' <summary>
    ''' Revit passes an ExternalCommandData object to an external command, and its Application
    ''' property yields a UIApplication.
    ''' </summary>
    Dim revit As ExternalCommandData
    Dim MyApp As UIApplication
    Dim MyUIDoc As UIDocument
    ''' <summary>
    ''' Model edits to a Revit Document must happen inside an open Revit Transaction. Both
    ''' Autodesk.Revit.DB and System.Transactions are imported and both define a Transaction class,
    ''' so a bare Transaction type name is ambiguous and must be written in full.
    ''' </summary>
    Dim MyDoc As Document
    Dim docs As DocumentSet
    Dim SelectedElements As ElementSet
    ''' <summary>
    ''' These path strings start as Nothing, so string operations on them fail until they are set.
    ''' </summary>
    Dim MyDocsPath As String
    Dim BradeRiaFilesPath As String
    Dim MyTemplatesFilePath As String
    Dim LastReadTemplateFile As String
    ''' <summary>
    ''' Excel interop objects are COM references, and the Excel process they drive keeps running
    ''' until Quit is called and the references are released.
    ''' </summary>
    Dim mExcelApplication As Excel.Application
    Dim mExcelWorkbook As Excel.Workbook
    ''' <summary>
    ''' The worksheet belongs to the workbook, and the workbook belongs to the application, so the
    ''' worksheet is only usable while both remain open.
    ''' </summary>
    Dim mExcelWorksheet As Excel.Worksheet


#End Region

#Region "Form/Controls Events"

#End Region

#Region "Choose Elements For Data Entry, Editing"

#Region "Choose Elements Button Code"

#End Region

#End Region

#Region "Review by Schedule"


#End Region

#Region "Edit Parameter Functions"

#End Region

#Region "Populate with existing parameters"

#End Region

#Region "Send parameter changes to Revit"

#End Region

#Region "Review/Set Selected Family Elements Code"


#End Region


#Region "Color, Text and Shared Parameter Value Extraction Code"


#End Region

#Region "Parameter Cleanup Activity"

#End Region

#Region "Legal Values"


#End Region


#Region "PNS Module Code"


#End Region

#Region "Ratios"


#End Region

#Region "Rooms: linking Room Finish Schedule Info to Gypsum Wall Types"


#End Region

#Region "Schedule TEST to verify packaged functionality"

#End Region

#Region "Send parameter info to RACK if connector, edit params in connectors"


#End Region

End Class
