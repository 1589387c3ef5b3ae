''' <summary>
''' Dialog that collects options for placing room or space tags and hands them back to the caller
''' through its properties once it closes. StatusCancel starts True, and only the OK handler clears
''' it, so a caller can read cancel from any other way of closing. OK copies the radio choice and
''' the text of the combo box that matches it into the backing fields. The radio handlers show one
''' tag-type combo box at a time, and they enable the links list only for linked rooms.
''' </summary>
Public Class RoomTagOptions

    Private StatusCancelVariable As Boolean = True
    Private UseHostRoomsVariable As Boolean = False
    Private PurgeExistingTagsVariable As Boolean = False

    Property StatusCancel As Boolean
        Get
            Return StatusCancelVariable
        End Get
        Set(ByVal value As Boolean)
            StatusCancelVariable = value
        End Set
    End Property
    Property UseHostRooms As Boolean
        Get
            Return UseHostRoomsVariable
        End Get
        Set(ByVal value As Boolean)
            UseHostRoomsVariable = value
        End Set
    End Property
    Property PurgeExistingTags As Boolean
        Get
            Return PurgeExistingTagsVariable
        End Get
        Set(ByVal value As Boolean)
            PurgeExistingTagsVariable = value
        End Set
    End Property
    Public Property RoomTagFamilyAndType As String
        Get
            Return RoomTagFamilyAndTypeVariable
        End Get
        Set(ByVal value As String)

        End Set
    End Property
    Private RoomTagFamilyAndTypeVariable As String = ""

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        StatusCancelVariable = False
        ' True only for the host-rooms option, so the linked-rooms and host-spaces options both
        ' give False.
        UseHostRoomsVariable = TagHostRoomsRadioButton.Checked
        ' Space tag text is used for host spaces, and room tag text for both room options,
        ' matching the combo box that the radio handlers left visible.
        RoomTagFamilyAndTypeVariable = If(TagHostSpacesRadioButton.Checked, SpaceTagTypeComboBox.Text, RoomTagTypeComboBox.Text)
        Me.Close()
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        StatusCancelVariable = True
        Me.Close()
    End Sub

    Private Sub TagHostRoomsRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles TagHostRoomsRadioButton.CheckedChanged


        If TagHostRoomsRadioButton.Checked Then
            SpaceTagTypeComboBox.Visible = False
            RoomTagTypeComboBox.Visible = True
            ListBox_Links.Enabled = False
        End If

    End Sub

    Private Sub RoomTagOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            ' A failed translation is reported and the form still loads, untranslated.
            Call TranslateThisForm(Me, True)
        Catch ex As Exception
            MsgBox("Unable to load Language Translations: " & ex.Message,
                   Title:="Language Translation Error")
        End Try

    End Sub


    Private Sub TagAllNotTaggedRadioButton_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub TagLinkedRoomsRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles TagLinkedRoomsRadioButton.CheckedChanged


        If TagLinkedRoomsRadioButton.Checked Then
            SpaceTagTypeComboBox.Visible = False
            RoomTagTypeComboBox.Visible = True
            ListBox_Links.Enabled = True
        End If

    End Sub

    Private Sub TagHostSpacesRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles TagHostSpacesRadioButton.CheckedChanged

        If TagHostSpacesRadioButton.Checked Then
            SpaceTagTypeComboBox.Visible = True
            RoomTagTypeComboBox.Visible = False
            ' Only a warning: OK can still be pressed and returns whatever text the empty combo
            ' box holds.
            If SpaceTagTypeComboBox.Items.Count = 0 Then
                MsgBox("There are no space tags loaded in this project.  Please load a space tag before continuing.", vbOKOnly,
                       Title:="No Space Tags Loaded")
            End If
            ListBox_Links.Enabled = False
        End If
    End Sub
End Class
