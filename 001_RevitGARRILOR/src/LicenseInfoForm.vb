' Runs the add-in's license dialog. On load it asks get_status whether this year's product is
' registered, and if so it hides the activation controls. Otherwise the user builds a request code
' from the machine's MAC string, mails it to support, and later pastes back a registration code.
' That code is tried first as an individual license and then as a network license. Yearnum ties
' the steps together: it is embedded in the request code and passed as a string to every check and
' registry write, while other handlers open the web page, request a domain-wide key, or extract
' and launch a bundled site-key program.
Imports Autodesk.Revit.ApplicationServices
Imports Microsoft.Win32
Imports System.Management
Public Class LicenseInfoForm
    ''' <summary>
    ''' VersionYear only appears in mail subjects and messages; Yearnum is the value encoded into
    ''' request codes and handed to the license and registry helpers.
    ''' </summary>
    Private Const VersionYear As Integer = 2021
    Private Const Yearnum As Integer = 21
    Private Sub RequestCodeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RequestCodeButton.Click
        Dim St As String, SetupString As String, YearHex As String, mbytes() As Byte, z As Integer
        Dim IsIndividualFlag As Boolean
        Dim yearx2 As String
        ' Seeds Rnd from the system timer, so each click yields a different request code for the
        ' same machine.
        Randomize()
        St = GetMAC()
        SetupString = ""
        ' Walks St backwards from position 22 to 1 and drops every character equal to St's third
        ' character. Each kept character is preceded by two random hex digits, each between 0 and
        ' E because Int(15 * Rnd()) never exceeds 14, so n kept characters give 3n characters.
        For x As Integer = 1 To 22
            If Mid(St, 23 - x, 1) <> Mid(St, 3, 1) Then
                SetupString &= Hex(Int(15 * Rnd()))
                SetupString &= Hex(Int(15 * Rnd()))
                SetupString &= Mid(St, 23 - x, 1)
            End If
        Next
        IsIndividualFlag = False
        YearHex = Hex(Yearnum)
        ' Splices the two digits of Hex(21) = "15" into the string, putting "1" after the first
        ' character and "5" before the last, so a 30-character string becomes 32.
        SetupString = Mid(SetupString, 1, 1) & Mid(YearHex, 1, 1) & Mid(SetupString, 2, Len(SetupString) - 2) & Mid(YearHex, 2, 1) & Mid(SetupString, Len(SetupString), 1)
        mbytes = HexStringToByteArray(SetupString)
        ' z is 1, 2 or 3. The bytes are rotated left by z, and z + 12 is appended as one hex digit
        ' (D, E or F), which records the shift in the final character.
        z = Int(Rnd() * 3) + 1
        mbytes = CircularBitShiftLeft(mbytes, z)
        SetupString = ByteArrayToHexString(mbytes) & Hex(z + 12)
        SetupString = SetupString.ToUpper
        RequestCodeLabel.Visible = True
        ActivationNoteLabel.Visible = RequestCodeLabel.Visible
        RequestLinkLabel.Visible = True
        RequestCodeBox.Visible = True
        RequestCodeBox.Text = SetupString
        yearx2 = CStr(VersionYear)
        Try
            ' Opens the default mail client with the code in the subject; if that fails, the code
            ' is shown in a message box for manual sending.
            Process.Start("mailto:support@zenvarexprojects.example?subject=ZenvaRex Tools for Revit " + yearx2 + " Registration: " + SetupString)
        Catch ex As Exception
            MsgBox("Unable to start email.  Please send Registration request code: " & SetupString _
                   & " to support@zenvarexprojects.example", MsgBoxStyle.OkOnly, "Email error")
        End Try
    End Sub
    Private Sub ActivateRegistrationButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActivateRegistrationButton.Click
        Dim RegCode As String
        RegCode = Trim(RegCodeEntry.Text)
        Try
            ' The individual check runs before the network check. A success stores the code, runs
            ' the process and domain-user helpers, and closes the form.
            If IsIndividualLicense(RegCode, Yearnum) = "Success" Then
                setREG(RegCode, CStr(Yearnum))
                CheckOrCreateProc(CStr(Yearnum))
                CreateDomainUser(CStr(Yearnum))
                Close()
            ElseIf IsNetworkLicense(RegCode, Yearnum) = "Success" Then
                setNetKeyREG(RegCode, CStr(Yearnum))
                Close()
            Else
                MsgBox("Incorrect registration.  Verify that the Registration Code entered was created from an activation request code generated from this machine.  " & _
                       "Contact support@zenvarexprojects.example for more information.", MsgBoxStyle.OkOnly, "BradeRia Licensing")
            End If
        Catch ex As Exception
            ' Any exception from the checks or the setup calls is reported with the same message
            ' as a rejected code.
            MsgBox("Incorrect registration.  Verify that the Registration Code entered was created from an activation request code generated from this machine.  " & _
                   "Contact support@zenvarexprojects.example for more information.", MsgBoxStyle.OkOnly, "BradeRia Licensing")
            Exit Sub
        End Try
    End Sub
    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub PurchaseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PurchaseButton.Click
        Try
            Process.Start("www.zenvarexprojects.example")
        Catch ex As Exception
            MsgBox("Unable to open web page.  Please go to www.zenvarexprojects.example", MsgBoxStyle.OkOnly, "Web error")
            Exit Sub
        End Try
    End Sub

    Private Sub LicenseInfoForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim k As Integer
        ' When get_status returns 1, every request, purchase and activation control is hidden,
        ' leaving IsRegisteredLabel; any other value leaves the form as designed.
        k = get_status(CStr(Yearnum), True)
        If k = 1 Then
            IsRegisteredLabel.Visible = True
            RegCodeLabel.Visible = False
            Label1.Visible = False
            RichTextBox1.Visible = False
            Label5.Visible = False
            Label7.Visible = False
            PurchaseButton.Visible = False
            RequestCodeButton.Visible = False
            RequestNetworkKeyButton.Visible = False
            RegCodeEntry.Visible = False
            NotRegisteredLabel.Visible = False
            ActivateRegistrationButton.Visible = False
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            Process.Start("www.zenvarexprojects.example")
        Catch ex As Exception
            MsgBox("Unable to open web page.  Please go to www.zenvarexprojects.example", MsgBoxStyle.OkOnly, "Web error")
            Exit Sub
        End Try
    End Sub
    Private Sub RequestNetworkKeyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RequestNetworkKeyButton.Click
        Dim yearx2 As String
        RequestCodeLabel.Visible = True
        ActivationNoteLabel.Visible = RequestCodeLabel.Visible
        RequestLinkLabel.Visible = True
        RequestCodeBox.Visible = True
        ' Network requests carry the Windows domain name instead of a machine code. The name is
        ' placed in RequestCodeBox so that RequestLinkLabel can resend it.
        RequestCodeBox.Text = "Domain: '" + Environment.UserDomainName.ToString() + "'"
        yearx2 = CStr(VersionYear)
        Try
            Process.Start("mailto:support@zenvarexprojects.example?subject=ZenvaRex Tools for Revit " _
                          + yearx2 + " Network Registration for domain: '" + Environment.UserDomainName.ToString() + "'")
        Catch ex As Exception
            MsgBox("Unable to start email.  Please send Registration request for domain: '" + Environment.UserDomainName.ToString() + "' to support@zenvarexprojects.example", MsgBoxStyle.OkOnly, "Email error")
        End Try
    End Sub
    Private Sub RequestLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles RequestLinkLabel.LinkClicked
        Dim yearx2 As String
        yearx2 = CStr(VersionYear)
        Try
            ' Resends whatever RequestCodeBox currently holds, so this link serves both the
            ' machine request code and the domain text.
            Process.Start("mailto:support@zenvarexprojects.example?subject=ZenvaRex Tools for Revit " + yearx2 + " Registration: " & RequestCodeBox.Text)
        Catch ex As Exception
            MsgBox("Unable to start email.  Please send Registration request code: " & RequestCodeBox.Text _
                   & " to support@zenvarexprojects.example", MsgBoxStyle.OkOnly, "Email error")
        End Try
    End Sub

    Private Sub SiteKeyLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles SiteKeyLinkLabel.LinkClicked

        Dim documents_path As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Dim newpath As String = documents_path + "\" + "BradeRia Files" + "\" + "Updates" + "\"
        ' CreateDirectory does nothing if the folder already exists. It sits outside the Try, so a
        ' failure here bypasses the message box below.
        My.Computer.FileSystem.CreateDirectory(newpath)

        Dim myprogname As String = ""
        Try
            myprogname = newpath + "2021BradeRiaSiteKeyRegister.exe"
            ' Overwrites any earlier copy with the embedded resource bytes, then launches the file
            ' through the shell; the form closes only if the start succeeded.
            System.IO.File.WriteAllBytes(myprogname, My.Resources._2021BradeRiaSiteKeyRegister)

            Dim Info As New ProcessStartInfo()
            Info.UseShellExecute = True
            Info.FileName = myprogname

            System.Diagnostics.Process.Start(Info)
            Me.Close()
        Catch ex As Exception
            MsgBox("Unable to start: " + myprogname + ".  Check that you have the necessary permissions.", MsgBoxStyle.OkOnly, "Unable to start application")
        End Try
    End Sub

End Class
