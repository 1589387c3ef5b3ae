' Declares the state for a Windows Forms window that links Excel ranges into Revit views. It holds
' the form's controls, including a grid whose columns carry each linked range's source, view,
' font, scale, line-style and colour settings. It also holds the Revit command context and active
' document, and the Excel application, workbook and worksheet objects. The remaining fields cover
' the chosen Revit line styles, import options, process IDs, and a lock with a counter that
' coordinate work spread over several threads.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Drawing.Drawing2D
Imports System.Environment
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.Runtime.InteropServices.Marshal
Imports System.Threading
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports System.DirectoryServices.AccountManagement
Imports System.ComponentModel
Imports System.Runtime
Imports System.Threading.Thread
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.ComTypes
Imports System.Xml.XPath
Imports Microsoft.Office.Interop

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Win32 call that asks Windows to bring the window with the given handle to the front; a
    ''' nonzero result means the request succeeded.
    ''' </summary>
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Long

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses receive these controls' events, and reassigning
    ''' a field moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents LanguageOptionsButton As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents UseExcelColorsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxSearch As System.Windows.Forms.TextBox
    Friend WithEvents SearchTimer1 As System.Windows.Forms.Timer
    Friend WithEvents LabelSearch As System.Windows.Forms.Label
    Friend WithEvents CheckBoxUseMultipleThreads As System.Windows.Forms.CheckBox
    Friend WithEvents ApplyChangesButton As System.Windows.Forms.Button
    Friend WithEvents DiscardButton As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents MediumLineStyleComboBox As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Grid columns, one per stored attribute of a linked range, so each grid row describes one
    ''' range with its target view, font sizing, scale factors, line styles and shading or colour
    ''' flags.
    ''' </summary>
    Friend WithEvents Status As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Source As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Range As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RevitView As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CADFile As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DateUpdated As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FontBaseSize As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FontNumerator As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FontDenominator As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FontUnits As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CellWidthScale As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CellHeightScale As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TextboxWidthScale As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewFactorScale As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LineStyleThin As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LineStyleMedium As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LineStyleThick As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UseShading As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UseColors As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WatchVideoButton As System.Windows.Forms.Button
    Friend WithEvents ShowNonVisRangesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OpenFilesReadOnlyCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxOpenReadOnly As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Revit hands this to an external command; it gives access to the running application and its
    ''' active document.
    ''' </summary>
    Private revit As Autodesk.Revit.UI.ExternalCommandData
    Dim MyDoc As Autodesk.Revit.DB.Document
    Dim MyApp As UIApplication
    Dim MyUIDoc As UIDocument
    Dim DoneInitializing As Boolean

    Dim GotSmallLineError As Boolean

    ''' <summary>
    ''' Declared As Object, so calls on these Excel objects are late-bound through COM at run time
    ''' and a misspelled member fails only when it is reached.
    ''' </summary>
    Private mExcelApplication As Object
    Private mExcelWorkbook As Object
    Private mExcelWorksheet As Object

    'Excel Global Variables
    Dim GlobalThinLineStyle As GraphicsStyle
    Dim GlobalMediumLineStyle As GraphicsStyle
    Dim GlobalThickLineStyle As GraphicsStyle
    Dim ExcelProcessIDsOnStartup As List(Of Integer)
    Dim GlobalXLImportOptions As DraftXL.XLImportOptions

    Dim selectedcells As System.Windows.Forms.DataGridViewSelectedCellCollection
    Dim CompletedAllThreads As Boolean

    'Multi-threading constant
    Const NumberOfThreadsToUse As Integer = 8
    ''' <summary>
    ''' Typed against the Excel interop Range, unlike the late-bound Object fields above, so its
    ''' member calls are checked at compile time.
    ''' </summary>
    Dim GlobalExcelRange As Excel.Range
    Dim ProgCurrent As Integer

    ''' <summary>
    ''' ReadOnly keeps one instance for the form's lifetime; SyncLock only excludes other threads
    ''' while they all lock the same object.
    ''' </summary>
    Private ReadOnly _lockObject As New Object ' Lock object for synchronizing access
    ''' <summary>
    ''' Shared by worker threads; an increment is a read followed by a write, so it must be done
    ''' under the lock or it can lose counts.
    ''' </summary>
    Private _completedCount As Integer
End Class
