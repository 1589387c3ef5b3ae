' Holds the designer-declared controls and the working state of a Windows Forms form built on the
' Revit API. The Imports aliases make TextBox, ComboBox, Button, TreeView, RadioButton and
' CheckBox resolve to the Windows Forms controls, so these unqualified names in this class never
' bind to a same-named type from another imported namespace. The class is Partial, so its other
' parts share these fields. Controls declared WithEvents can be wired to handlers through Handles
' clauses, and the remaining fields carry Revit documents, element lists, maps and rules between
' those handlers.
Imports Autodesk.Revit.DB
Imports TextBox = System.Windows.Forms.TextBox
Imports ComboBox = System.Windows.Forms.ComboBox
Imports Button = System.Windows.Forms.Button
Imports TreeView = System.Windows.Forms.TreeView
Imports RadioButton = System.Windows.Forms.RadioButton
Imports CheckBox = System.Windows.Forms.CheckBox

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets any code in the same assembly reach these controls and lets Handles
    ''' clauses attach to their events. Assigning a new control to one of these fields moves those
    ''' handlers onto it.
    ''' </summary>
    Friend WithEvents Label13 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents Label30 As Label
    Friend WithEvents Label31 As Label
    Friend WithEvents MatchParameterSetTextBox As TextBox
    Friend WithEvents MatchParameterSourceTextBox As TextBox
    Friend WithEvents MatchTypeSourceTextBox As TextBox
    Friend WithEvents MatchFamilySourceTextBox As TextBox
    Friend WithEvents MatchCategorySourceTextBox As TextBox
    Friend WithEvents MatchDocumentSourceTextBox As TextBox
    Friend WithEvents RuleNameListBox As ListBox
    Friend WithEvents ApplyValuesButton As Button
    Friend WithEvents Label32 As Label
    Friend WithEvents Label33 As Label
    Friend WithEvents Label34 As Label
    Friend WithEvents ImportRulesButton As Button
    Friend WithEvents LinkToSelfCheckBox As CheckBox
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents ProgressTextBox As TextBox
    Friend WithEvents LanguageOptionsButton As Button
    Friend WithEvents ParameterSetFilterComboBox As ComboBox
    Friend WithEvents Label36 As Label
    Friend WithEvents CancelButton As Button
    Friend WithEvents CheckBoxShowMissingMatches As CheckBox
    Friend WithEvents CheckBoxHideExistingLinks As CheckBox
    Friend WithEvents ButtonCreateMatchElement As Button
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents Label37 As Label
    Friend WithEvents CurrentParamSetComboBox2 As ComboBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Elem1ParameterComboBox2 As ComboBox
    Friend WithEvents Elem2ParameterCombobox2 As ComboBox
    Friend WithEvents Label39 As Label
    Friend WithEvents Label38 As Label
    Friend WithEvents MatchParameter2DestinationTextBox As TextBox
    Friend WithEvents Label40 As Label
    Friend WithEvents MatchParameter2SourceTextBox As TextBox

#Disable Warning BC42105, BC42106, BC42353, BC42355

    ''' <summary>
    ''' Holds a DataGridView row selection and stays Nothing until it is assigned.
    ''' </summary>
    Private selected As DataGridViewSelectedRowCollection
    ''' <summary>
    ''' These Revit handles start as Nothing and must be assigned before any member uses them.
    ''' </summary>
    Dim revit As Autodesk.Revit.UI.ExternalCommandData
    Dim MyApp As Autodesk.Revit.UI.UIApplication
    Dim MyUIDoc As Autodesk.Revit.UI.UIDocument
    Dim MyDoc As Document
    Dim GlobalDocsList As DocumentSet
    Dim SelectedElements As ElementSet
    Dim MyDocsPath As String
    Dim BradeRiaFilesPath As String
    Dim MyTemplatesFilePath As String
    ''' <summary>
    ''' Boolean fields start False, so a cancel is seen only after something sets HasCancelled.
    ''' </summary>
    Dim HasCancelled As Boolean
    Dim LastReadTemplateFile As String
    ''' <summary>
    ''' Created with the form, so both filtered lists are empty rather than Nothing before their
    ''' first use.
    ''' </summary>
    Dim FilteredElement1List As New List(Of Element)
    Dim FilteredElement2List As New List(Of Element)
    ''' <summary>
    ''' Made once with the form, so both sides stay filled when PLinker shows the form again.
    ''' </summary>
    Dim Parameter1ValueListMap As New List(Of ElementMap)
    ''' <summary>
    ''' Created with the form alongside Parameter1ValueListMap, so neither list is ever Nothing.
    ''' </summary>
    Dim Parameter2ValueListMap As New List(Of ElementMap)
    ''' <summary>
    ''' Starts False until something sets it.
    ''' </summary>
    Dim DoneInitializing As Boolean
    Dim SPFilesListFromTemplate As IList(Of String)
    Dim SPFilesListFromCurrentSession As IList(Of String)
    Dim GlobalDocsMapList As List(Of DocumentNameMap)
    Dim CurrentTemplateList As IList(Of String)
    ''' <summary>
    ''' Unlike the lists above, these are declared without New and stay Nothing until they are
    ''' assigned. Calling a member on one before then throws NullReferenceException.
    ''' </summary>
    Dim AllParameterMaps As List(Of ParameterMap)
    Dim AllElementMaps As List(Of ElementMap)
    Dim OrigParameterMaps As List(Of ParameterMap)
    Dim OrigElementMaps As List(Of ElementMap)
    ''' <summary>
    ''' Holds DateTime.MinValue until it is assigned.
    ''' </summary>
    Dim DateMapsFileLastModified As DateTime
    Dim AllMatchElementRules As List(Of MatchElementsRule)
    Dim OrigMatchElementRules As List(Of MatchElementsRule)
    Dim ListOfLinkedDocs As DocumentSet
    Dim ListofDocumentsWithRooomSpaceLists As List(Of DocumentWithRooomSpaceLists)
    Dim StatusCommandVariable As String

#Enable Warning BC42105, BC42106, BC42353, BC42355

End Class
