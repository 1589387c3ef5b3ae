''' <summary>
''' A dialog that shows the parameter names passed to its constructor as a checked list and records
''' which ones the user picks. The Load handler fills the list from the stored array. The All and
''' None links check or uncheck every item. The Proceed button copies the checked names, in list
''' order, into the array that NamesToCreate returns, then closes the form, so callers should read
''' NamesToCreate after the dialog closes.
''' </summary>
Public Class ParameterToCreateSelector
    Private ParameterNamesToCreate() As String
    Private ParameterNamesToWrite() As String

    Public Property NamesToCreate() As String()
        Get
            Return ParameterNamesToCreate
        End Get
        Set(ByVal value As String())

        End Set
    End Property

    Public Sub New(ByVal ReceivedParamList() As String)
        ParameterNamesToWrite = ReceivedParamList
        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Private Sub ParameterToCreateSelector_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CheckedListBox1.Items.AddRange(ParameterNamesToWrite)
    End Sub

    Private Sub ProceedButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProceedButton.Click
        Dim index As Integer = 0
        For Each item As Object In CheckedListBox1.CheckedItems
            ' ReDim Preserve grows the array by one slot for each checked item, so three checked
            ' names fill indices 0 to 2. If nothing is checked, the array keeps its previous
            ' value, which is Nothing on a new form.
            ReDim Preserve ParameterNamesToCreate(index)
            ParameterNamesToCreate(index) = CType(item, String)
            index = index + 1
        Next
        Me.Close()
    End Sub

    Private Sub CheckedListBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckedListBox1.Click
    End Sub


    Private Sub AllLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles AllLinkLabel.LinkClicked
        Dim index As Integer
        For index = 0 To CheckedListBox1.Items.Count - 1
            CheckedListBox1.SetItemChecked(index, True)
        Next
    End Sub

    Private Sub NoneLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles NoneLinkLabel.LinkClicked
        Dim index As Integer
        For index = 0 To CheckedListBox1.Items.Count - 1
            CheckedListBox1.SetItemChecked(index, False)
        Next
    End Sub
End Class
