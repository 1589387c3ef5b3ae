Public Class ParameterToCreateSelector

    Dim ParameterNamesToCreate As String()      ' Will be an array of string values
    Dim ParameterNamesToWrite As String()       ' Will be an array of string values

	''' <summary>
	''' Stays Nothing when nothing is ticked or the form closes without Proceed, so callers must
	''' check for Nothing before use.
	''' </summary>
	Public Property NamesToCreate As String()
		Get
			Return ParameterNamesToCreate
		End Get
		Set(ByVal value As String())
		End Set
	End Property

	Public Sub New(ReceivedParamList As String())

        ParameterNamesToWrite = ReceivedParamList       ' Will be an array of string values

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub ParameterToCreateSelector_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The names are listed only once the form loads.
        CheckedListBox1.Items.AddRange(ParameterNamesToWrite)
    End Sub

	Private Sub ProceedButton_Click(sender As Object, e As EventArgs) Handles ProceedButton.Click
		Dim i As Integer = 0
		Dim element As String
		For Each element In CheckedListBox1.CheckedItems
			' Grows the array by one per ticked name, keeping list order; ticking the first and
			' third of three names gives a two-element array.
			ReDim Preserve ParameterNamesToCreate(i)
			ParameterNamesToCreate(i) = element
			i += 1
		Next
		Me.Close()
	End Sub

	Private Sub CheckedListBox1_Click(sender As Object, e As EventArgs) Handles CheckedListBox1.Click

    End Sub

	Private Sub AllLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles AllLinkLabel.LinkClicked
		Dim i As Integer
		For i = 0 To CheckedListBox1.Items.Count - 1
			CheckedListBox1.SetItemChecked(i, True)
		Next i
	End Sub

	Private Sub NoneLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles NoneLinkLabel.LinkClicked
		Dim i As Integer
		For i = 0 To CheckedListBox1.Items.Count - 1
			CheckedListBox1.SetItemChecked(i, False)
		Next i
	End Sub

End Class
