Imports Autodesk.Revit.UI

' The licence gate (FileRoutines.GetInquiry, Mac2.get_status) and Licensing/Activation (LicenseInfoForm).
' Mac2 keeps its state with SaveSetting under "CSLP25"; the tests change only what they put back.
Public Class LicenceTests

    ' Mac2 records the day of each run (IDD: month, day and year in hex); a clock set back before that day
    ' is taken as tampering: 3, the licence form, and the command stops. PLinker still runs, update-only.
    <Fact>
    Public Sub ClockSetBackStopsTheCommandWithTheLicenceFormAndLeavesPLinkerUpdateOnly()
        Dim host = NewHost()
        Dim lastRun = GetSetting("CSLP25", "reg_key", "IDD", "")
        Dim nextWeek = Today.AddDays(7)
        SaveSetting("CSLP25", "reg_key", "IDD", Hex(nextWeek.Month) & nextWeek.Day.ToString("X2") & Hex(nextWeek.Year))
        Try
            Dim stopped As Tuple(Of Result, String) = Nothing
            Dim dialogs = Answering(Sub() stopped = Forward(host, "UpdateModelExport"))
            Dim plinker As Tuple(Of Result, String) = Nothing
            Answering(Sub() plinker = Forward(host, "UpdatePLinker"))

            Assert.Equal(2, dialogs.Count)
            Assert.StartsWith("BradeRia License: The date on this computer has been tampered with and this program will be disabled.", dialogs(0))
            Assert.Equal("License Information", dialogs(1))
            Assert.Equal(Tuple.Create(Result.Succeeded, ""), stopped)
            Assert.Equal("2025AddIns PLinker UpdateOnly", plinker.Item2)
        Finally
            SaveSetting("CSLP25", "reg_key", "IDD", lastRun)
        End Try
    End Sub

    <Fact>
    Public Sub LicensingShowsTheUnregisteredStateAndRefusesAWrongKeyWithTheCodesMessage()
        Dim host = NewHost()
        Dim key As String = Nothing
        Dim unregistered As Boolean

        Dim dialogs = Answering(Sub() host.RunCommand(Bridge, "Revit.GARRILOR.UpdateLicenseInfo"),
                                Sub(form)
                                    If form.GetType().Name <> "LicenseInfoForm" Then Return
                                    key = GetSetting("CSLP25", "reg_key", "Reg_num", "")
                                    unregistered = form.Controls.Find("NotRegisteredLabel", True).Single().Visible
                                    form.Controls.Find("RegCodeEntry", True).Single().Text = " 3A5F0C9E11B2D47E8F60A1C3B5D7E9F0A2C4E6D8 "
                                    CType(form.Controls.Find("ActivateRegistrationButton", True).Single(), Button).PerformClick()
                                End Sub)

        Assert.True(unregistered)
        Assert.Equal({"License Information", "BradeRia Licensing: Incorrect registration.  Verify that the Registration Code entered " &
                      "was created from an activation request code generated from this machine.  Contact support@toolvendor.example for more information."}, dialogs)
        Assert.Equal(key, GetSetting("CSLP25", "reg_key", "Reg_num", ""))
        Assert.Equal("", GetSetting("CSLP25", "Net_reg_key", "Reg_num", ""))
    End Sub

End Class
