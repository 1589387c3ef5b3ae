Imports RevitHost

' Customize Toolbar (ConfigureToolbar, RFOptionsForm) writes RFSettings.ini, which the Ribbon reads when
' the host starts again.
Public Class ToolbarTests

    <Fact>
    Public Sub CustomizeToolbarRenamesTheTabAndHidesAButtonAfterARestart()
        ' Start with no RFSettings.ini, so the first host's ribbon and the options form begin from
        ' their defaults.
        File.Delete(Settings)
        Dim host = NewHost()
        Try
            Dim dialogs = Answering(Sub() host.RunCommand(Bridge, "Revit.GARRILOR.ConfigureToolbar"),
                                    Sub(form)
                                        ' Other windows shown during the command are left to
                                        ' Answering, which records their captions and text as
                                        ' dialogs.
                                        If form.GetType().Name <> "RFOptionsForm" Then Return
                                        form.Controls.Find("ToolBarNameBox", True).Single().Text = "My Tools"
                                        Dim buttons = CType(form.Controls.Find("ShowButtonsList", True).Single(), CheckedListBox)
                                        buttons.SetItemChecked(buttons.Items.IndexOf("DraftXL"), False)
                                        CType(form.Controls.Find("SaveButton", True).Single(), Button).PerformClick()
                                    End Sub)
            ' A second session over the same manifest folder stands for the restart: its Ribbon
            ' reads the settings just saved.
            Dim restarted As New HostSession With {.ManifestFolders = New List(Of String) From {Addins}}
            restarted.Start()

            Assert.Equal({"Customize Toolbar", "Customize Toolbar: Settings saved. They take effect when Revit restarts."}, dialogs)
            Assert.Equal({"My Tools"}, restarted.TabNames)
            Assert.Null(restarted.FindButton("DraftXL"))
            ' A button left checked must still be present, so the hiding applies only to DraftXL.
            Assert.NotNull(restarted.FindButton("ParameterTransformer"))
        Finally
            ' The settings file is shared by every test, so it is removed even when an assertion
            ' fails.
            File.Delete(Settings)
        End Try
    End Sub

End Class
