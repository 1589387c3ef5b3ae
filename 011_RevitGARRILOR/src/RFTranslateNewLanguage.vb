''' <summary>
''' A dialog that adds or deletes a translation language in the shared translation-map list. On load
''' it empties GlobalTranslationMaps, refills it with ReadTranslationMapsFromTextFile and binds the
''' combo box to ListOfLanguages, with PreferredLanguage selected. Adding a language copies every
''' map of the language chosen in the combo box into the new one, makes the new language preferred,
''' calls WriteTextFileFromMaps and registers the name. Deleting removes that language's maps and
''' name, falls back to "English" as the preferred language if needed, rebinds the combo box and
''' writes again. The NewLanguage property exposes the name last accepted by the add button.
''' </summary>
Public Class RFTranslateNewLanguage
    ''' <summary>
    ''' Stays "" until an add gets past the empty and duplicate checks.
    ''' </summary>
    Private NewLanguageInput As String = ""

    Property NewLanguage As String
        Get
            Return NewLanguageInput
        End Get
        Set(value As String)
            NewLanguageInput = value
        End Set
    End Property

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub AddLanguageButton_Click(sender As Object, e As EventArgs) Handles AddLanguageButton.Click
        Dim Map As TranslationMap
        ' An empty text box skips all work, and the form just closes.
        If NewLanguageTextBox.Text <> "" Then
            ' A duplicate name returns without closing, so the user can type another name.
            If ListOfLanguages.Contains(NewLanguageTextBox.Text) Then
                MsgBox("Language already exists.  Please enter a unique name.", MsgBoxStyle.OkOnly, "Language Exists")
                Exit Sub
            End If
            NewLanguageInput = NewLanguageTextBox.Text
            ' Copies are gathered in a separate list because adding to GlobalTranslationMaps
            ' inside its own For Each would throw.
            Dim MapsToAddList As New List(Of TranslationMap)

            For Each Map In GlobalTranslationMaps
                ' Every map of the source language becomes a map for the new language with the
                ' same Text and a blank Translation.
                If Map.Language = ExistingLanguagesComboBox.Text Then
                    Dim newMap As New TranslationMap
                    newMap.Language = NewLanguageInput
                    newMap.Text = Map.Text
                    newMap.Translation = ""
                    ' The source's improved wording wins over its Translation. For example,
                    ' Translation "Hola" with improvement "" seeds "Hola", while improvement
                    ' "Buenos" seeds "Buenos".
                    If Map.MyTranslationImprovement <> "" Then
                        newMap.MyTranslationImprovement = Map.MyTranslationImprovement
                    Else
                        newMap.MyTranslationImprovement = Map.Translation
                    End If
                    MapsToAddList.Add(newMap)
                End If
            Next

            For Each item In MapsToAddList
                If GlobalTranslationMaps.Contains(item) = False Then
                    GlobalTranslationMaps.Add(item)
                Else
                    Dim test As String = "Shouldn't get here"
                End If
            Next

            ' The new language is made preferred before the file is written.
            PreferredLanguage = NewLanguageInput

            WriteTextFileFromMaps()
            If ListOfLanguages.Contains(NewLanguageInput) = False Then
                ListOfLanguages.Add(NewLanguageInput)
            End If

            MsgBox("Language Added: " + NewLanguageTextBox.Text, MsgBoxStyle.OkOnly, "Language Added")
        End If
        Me.Close()
    End Sub

    Private Sub RFTranslateNewLanguage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The read starts from an empty list, so opening the form again doesn't stack a second
        ' copy of the maps.
        GlobalTranslationMaps = New List(Of TranslationMap)

        ReadTranslationMapsFromTextFile(TranslationsFilePath)
        ExistingLanguagesComboBox.DataSource = ListOfLanguages
        ExistingLanguagesComboBox.Text = PreferredLanguage
        ' A translation failure only shows a message, and the form stays usable.
        Try
            TranslateThisForm(Me, True)
        Catch ex As Exception
            MsgBox("Unable to load Language Translations: " & ex.Message, MsgBoxStyle.OkOnly, "Language Translation Error")
        End Try

    End Sub

    Private Sub DeleteExistingButton_Click(sender As Object, e As EventArgs) Handles DeleteExistingButton.Click
        ' "English" can't be deleted, and it is also the fallback preferred language below.
        If ExistingLanguagesComboBox.Text = "English" Then
            MsgBox("Cannot delete original language.", MsgBoxStyle.OkOnly, "Can't Delete")
        Else
            Dim result = MessageBox.Show("Are you sure you want to delete language: " + ExistingLanguagesComboBox.Text + "?",
                          "Delete Language?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            'If the result is Yes Then
            If (result = DialogResult.Yes) Then
                Dim Map As TranslationMap
                ' Matches are collected first because removing from GlobalTranslationMaps during
                ' its own For Each would throw.
                Dim MapsToRemoveList As New List(Of TranslationMap)
                For Each Map In GlobalTranslationMaps
                    If Map.Language = ExistingLanguagesComboBox.Text Then
                        Dim newMap As New TranslationMap
                        newMap.Language = Map.Language
                        newMap.Text = Map.Text
                        MapsToRemoveList.Add(newMap)
                    End If
                Next

                For Each item In MapsToRemoveList
                    If GlobalTranslationMaps.Contains(item) = True Then
                        GlobalTranslationMaps.Remove(item)
                    Else
                        Dim test As String = "Shouldn't get here"
                    End If
                Next

                If ListOfLanguages.Contains(ExistingLanguagesComboBox.Text) Then
                    ListOfLanguages.Remove(ExistingLanguagesComboBox.Text)
                End If
                If PreferredLanguage = ExistingLanguagesComboBox.Text Then
                    PreferredLanguage = "English"
                End If
                ' Clearing DataSource before reassigning the same list forces the combo box to
                ' rebind, so the deleted name disappears from its items.
                ExistingLanguagesComboBox.DataSource = Nothing
                ExistingLanguagesComboBox.DataSource = ListOfLanguages
                ExistingLanguagesComboBox.Text = PreferredLanguage
                ' The file is written only after the maps, language list and preferred language
                ' are all updated.
                WriteTextFileFromMaps()

                MsgBox("Deleted Language", MsgBoxStyle.OkOnly, "Delete Language")
            End If
        End If

    End Sub

End Class
