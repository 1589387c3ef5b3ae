''' <summary>
''' Shows a dialog where the user picks a scope (none, the selected items or chosen levels) and, for
''' levels, whether to create one view per level. Clicking OK copies the control states into private
''' fields and gathers the chosen level names, which the caller reads through the properties after
''' the dialog closes. Cancel only raises the cancel flag and closes. A shared resource manager is
''' created on first use and can be paired with a shared culture.
''' </summary>
<Global.System.CodeDom.Compiler.GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCode()> _
Public Class SetBoundingBoxSelector

    ''' <summary>
    ''' These defaults are what the properties report when OK never completes, for example after
    ''' Cancel.
    ''' </summary>
    Private RadioNoneChecked As Boolean = False
    Private RadioSelectedChecked As Boolean = True
    Private RadioLevelsChecked As Boolean = False
    Private CheckboxOneViewPerlevelChecked As Boolean = False
    ''' <summary>
    ''' Filled only once validation passes, just before the dialog closes.
    ''' </summary>
    Private ListOfSelectedValues As New List(Of String)
    ''' <summary>
    ''' Set only by Cancel, so callers should check it before relying on the other values.
    ''' </summary>
    Private StatusCancelVariable As Boolean = False

    Private Shared resourceMan As Global.System.Resources.ResourceManager
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Public Property StatusCancel() As Boolean
        Get
            Return StatusCancelVariable
        End Get
        Set(ByVal value As Boolean)
            StatusCancelVariable = value
        End Set
    End Property

    ''' <summary>
    ''' These getters return the states captured on OK, not the live controls.
    ''' </summary>
    Public Property NoneChecked() As Boolean
        Get
            Return RadioNoneChecked
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Property OneViewPerLevelChecked() As Boolean
        Get
            Return CheckboxOneViewPerlevelChecked
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Property SelectedChecked() As Boolean
        Get
            Return RadioSelectedChecked
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Property LevelsChecked() As Boolean
        Get
            Return RadioLevelsChecked
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Property FinalListOfSelectedValues() As List(Of String)
        Get
            Return ListOfSelectedValues
        End Get
        Set(ByVal value As List(Of String))
        End Set
    End Property

    Public Sub New(ByVal CustomText As String)
        InitializeComponent()
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click

        ' States are captured before validation, so a rejected OK still updates them, and the next
        ' OK overwrites them.
        RadioNoneChecked = RadioButtonNone.Checked
        RadioSelectedChecked = RadioButtonSelectedItems.Checked
        RadioLevelsChecked = RadioButtonSelectedLevels.Checked
        CheckboxOneViewPerlevelChecked = CheckBoxCreateOneViewPerLevel.Checked

        ' Only level mode requires a selection; the other modes close even when no level is
        ' chosen.
        If RadioButtonSelectedLevels.Checked = True Then
            If ListBoxLevel.SelectedItems.Count = 0 Then
                MsgBox("Please select one or more levels.", vbApplicationModal, "No Levels Selected")
                Exit Sub
            End If
        End If

        ' Runs in every mode, and each selected item must be a String or the loop throws on the
        ' cast.
        For Each selectedItem As String In ListBoxLevel.SelectedItems
            ListOfSelectedValues.Add(selectedItem)
        Next

        Me.Close()

    End Sub

    Private Sub RadioButtonSelectedLevels_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonSelectedLevels.CheckedChanged
        ' The level list and the one-view option can be used only while level mode is on.
        ListBoxLevel.Enabled = RadioButtonSelectedLevels.Checked
        CheckBoxCreateOneViewPerLevel.Enabled = RadioButtonSelectedLevels.Checked
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        StatusCancelVariable = True
        Me.Close()
    End Sub

    Friend Sub New()
    End Sub

    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            ' Built on first access and reused afterwards.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                ' The base name must match the embedded resource name, or lookups fail at run
                ' time.
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Revit.GARRILOR.SetBoundingBoxSelector", GetType(SetBoundingBoxSelector).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            ' Stored in a shared field, so one assignment applies to every instance.
            resourceCulture = value
        End Set
    End Property

End Class
