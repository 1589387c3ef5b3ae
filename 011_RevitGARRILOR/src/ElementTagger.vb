' Declares the controls and private state of a Windows Forms form marked as designer-generated.
' Each control is a Friend WithEvents field, so any method whose Handles clause names that field
' is attached to the object assigned to it, and reassigning the field moves that wiring to the new
' object. The private fields hold Revit handles, three path strings and a list of elements. None
' of them is assigned here, so each stays Nothing until it is set.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ElementTagger
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Fields numbered 2, 3 and 4 each form a set of a parameter TextBox, a comparison ComboBox, a
    ''' value TextBox and a Label, and sets 3 and 4 repeat this pattern further down.
    ''' </summary>
    Friend WithEvents TextBoxValueToCheck2 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxCompareOperator2 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxParam2 As System.Windows.Forms.TextBox
    Friend WithEvents LabelParam2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox180degreeLimit As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxFactorY As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxFactorX As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxParametersAreDistanceType As System.Windows.Forms.CheckBox
    Friend WithEvents LabelNumElementsSelected As System.Windows.Forms.Label
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents DeleteTemplateButton As System.Windows.Forms.Button
    Friend WithEvents RenameButton As System.Windows.Forms.Button
    Friend WithEvents DeleteFromSourceButton As System.Windows.Forms.Button
    Friend WithEvents LabelTagWarning As System.Windows.Forms.Label
    Friend WithEvents LabelThisTagNotLoaded As System.Windows.Forms.Label
    Friend WithEvents CheckBoxScale As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDeleteExistingTags As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSameSideLimit As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButtonAllElements As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelCustomActive As System.Windows.Forms.Label
    Friend WithEvents TextBoxBaseScale As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Radio buttons exclude each other only among controls that share the same parent container,
    ''' so whether OR and AND toggle together depends on where they are placed in the layout.
    ''' </summary>
    Friend WithEvents RadioButtonOR As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonAND As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBoxIncludeLinks As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxValueToCheck4 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxCompareOperator4 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxParam4 As System.Windows.Forms.TextBox
    Friend WithEvents LabelParam4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxValueToCheck3 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxCompareOperator3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxParam3 As System.Windows.Forms.TextBox
    Friend WithEvents LabelParam3 As System.Windows.Forms.Label
    Friend WithEvents WatchVideoButton As Button
    Friend WithEvents NoPresetsLabel As Label

    ''' <summary>
    ''' Revit passes ExternalCommandData to an external command. Its Application property gives a
    ''' UIApplication, whose ActiveUIDocument gives a UIDocument, whose Document gives the database
    ''' document, matching the next three fields.
    ''' </summary>
    Private revit As ExternalCommandData
    Private MyApp As UIApplication
    Private MyUIDoc As UIDocument
    Private MyDoc As Document
    Private MyDocsPath As String
    Private BradeRiaFilesPath As String
    Private MyTemplatesFilePath As String
    ''' <summary>
    ''' Holds Nothing until it is assigned, so code that reads it must not assume a list exists.
    ''' </summary>
    Private ListOfLinkedModelElements As IList(Of Element)

End Class
