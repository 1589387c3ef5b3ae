' Runs the licensing dialog: it builds a machine request code from the value `Mac2.GetMAC`
' returns, opens an email draft or web page for the user, and activates an entered registration
' code through `Mac2`. Every handler shares the year constants, so the request code, the email
' subject and the stored registration all agree on one release year. On load the form asks `Mac2`
' for the status and, when the status is 1, hides the request and activation controls. The request
' code must be created before the resend link has anything to send.
Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Diagnostics
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Strings
Imports Microsoft.VisualBasic.Interaction
Imports Microsoft.VisualBasic.Conversion
Imports Microsoft.Win32
Public Class LicenseInfoForm
    ''' <summary>
    ''' Full year, used only as text in email subjects.
    ''' </summary>
    Const VersionYear As Integer = 2025
    ''' <summary>
    ''' Short year, passed to every `Mac2` call and embedded in the request code as `Hex(25)`, which
    ''' is "19".
    ''' </summary>
    Const Yearnum As Integer = 25

    Private Sub RequestCodeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RequestCodeButton.Click
        Dim h As Integer
        Dim hRegCodeNum, hRegCode As String
        Dim b() As Byte
        ' get a random number for a mask 
        Randomize()
        ' Each pass walks the source string backwards, from position 22 down to 1. Any character
        ' equal to the third character is skipped. Each kept character becomes three characters:
        ' two random hex digits and then the character itself. `Int(15 * Rnd())` gives 0 to 14, so
        ' the padding digits range from 0 to E.
        hRegCodeNum = Mac2.GetMAC()
        hRegCode = ""
        ' Add two random hex digits ahead of each MAC digit
        For h = 1 To 22
            If Mid(hRegCodeNum, 23 - h, 1) <> Mid(hRegCodeNum, 3, 1) Then
                hRegCode = hRegCode & Hex(Int(15 * Rnd()))
                hRegCode = hRegCode & Hex(Int(15 * Rnd()))
                hRegCode = hRegCode & Mid(hRegCodeNum, 23 - h, 1)
            End If
        Next
        Dim hYearLeft As String
        Dim bDomain As Boolean = False
        hYearLeft = Hex(Yearnum)
        ' Splices the two year digits in after the first character and before the last one. For
        ' example, "ABCDEF" becomes "A1BCDE9F".
        hRegCode = Mid(hRegCode, 1, 1) _
            + Mid(hYearLeft, 1, 1) _
            + Mid(hRegCode, 2, Len(hRegCode) - 2) _
            + Mid(hYearLeft, 2, 1) _
            + Mid(hRegCode, Len(hRegCode), 1)
        ' The spliced string is turned into bytes and rotated left by 1 to 3 bits. One hex digit,
        ' shift + 12, is then appended so the reader of the code can undo the rotation. A shift of
        ' 2, for example, appends "E".
        b = Mac2.HexStringToByteArray(hRegCode)
        Dim shift As Integer
        shift = Int(Rnd() * 3&) + 1
        b = Mac2.CircularBitShiftLeft(b, shift)
        hRegCode = Mac2.ByteArrayToHexString(b) + Hex(shift + 12)
        hRegCode = hRegCode.ToUpper
        ' The code is shown on screen before the mail client is launched, so the user can still
        ' copy it if launching fails.
        RequestCodeLabel.Visible = True
        ActivationNoteLabel.Visible = RequestCodeLabel.Visible
        RequestLinkLabel.Visible = True
        RequestCodeBox.Visible = True
        RequestCodeBox.Text = hRegCode
        Dim vyear As String
        ' The implicit Integer-to-String conversion yields "2025" for the subject line.
        vyear = VersionYear
        Try
            Process.Start(New ProcessStartInfo("mailto:support@toolvendor.example?subject=" _
                        & "ZenvaRex Tools for Revit " + vyear + " Registration: " & hRegCode) With {.UseShellExecute = True})
        Catch ex As Exception
            ' Could not start the application.
            MsgBox("Unable to start email.  Please send Registration request code: " _
                   & hRegCode & " to support@toolvendor.example", MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal, "Email error")

        End Try
    End Sub


    ''' <summary>
    ''' Tries the code as an individual license first and only then as a network license. Both
    ''' checks return the text "Success" on acceptance. Any exception from either check shows the
    ''' same rejection message as a plain failure.
    ''' </summary>
    Private Sub ActivateRegistrationButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActivateRegistrationButton.Click
        Dim EnteredRegCode, resultIndLic, resultNetLic As String
        EnteredRegCode = Trim(RegCodeEntry.Text)

        Try

            resultIndLic = Mac2.IsIndividualLicense(EnteredRegCode, Yearnum)
            If resultIndLic = "Success" Then
                ' On an individual license, the registration is stored and then the two follow-up
                ' `Mac2` setup calls run, in this order, before the form closes.
                Mac2.setREG(EnteredRegCode, Yearnum)
                Mac2.CheckOrCreateProc(Yearnum)
                Mac2.CreateDomainUser(Yearnum)
                Me.Close()
            Else
                resultNetLic = Mac2.IsNetworkLicense(EnteredRegCode, Yearnum)
                If resultNetLic = "Success" Then
                    ' A network key is stored through its own setter. None of the setup calls used
                    ' for individual licenses run here.
                    Mac2.setNetKeyREG(EnteredRegCode, Yearnum)
                    Me.Close()
                Else
                    MsgBox("Incorrect registration.  Verify that the Registration Code entered " _
                        & "was created from an activation request code generated from this machine.  " _
                        & "Contact support@toolvendor.example for more information.",
                        MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal, "BradeRia Licensing")
                End If
            End If
        Catch ex As Exception
            MsgBox("Incorrect registration.  Verify that the Registration Code entered " _
                       & "was created from an activation request code generated from this machine.  " _
                       & "Contact support@toolvendor.example for more information.",
                       MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal, "BradeRia Licensing")

        End Try
    End Sub


    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub PurchaseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PurchaseButton.Click
        Try
            ' `UseShellExecute` lets the shell resolve the address with the default browser. If no
            ' handler exists, the catch shows the address instead.
            Process.Start(New ProcessStartInfo("www.toolvendor.example") With {.UseShellExecute = True})
        Catch ex As Exception
            ' Could not start the application.
            MsgBox("Unable to open web page.  Please go to www.toolvendor.example", MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal, "Web error")
        End Try
    End Sub

    Private Sub LicenseInfoForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Passing True along with the year asks `Mac2` for the status. A result of exactly 1 is
        ' treated as registered, and every request and activation control is hidden. Any other
        ' value leaves the designer's default visibility unchanged.
        If Mac2.get_status(Yearnum, True) = 1 Then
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

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) _
        Handles LinkLabel1.LinkClicked
        Try
            ' Same browser launch as the purchase button, reached from the link label.
            Process.Start(New ProcessStartInfo("www.toolvendor.example") With {.UseShellExecute = True})
        Catch ex As Exception
            ' Could not start the application.
            MsgBox("Unable to open web page.  Please go to www.toolvendor.example", MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal, "Web error")
        End Try

    End Sub

    ''' <summary>
    ''' Unlike the machine request, the domain request sends no generated code. The box holds the
    ''' quoted domain name, so a resend through `RequestLinkLabel` puts that text in the subject.
    ''' </summary>
    Private Sub RequestNetworkKeyButton_Click(sender As Object, e As EventArgs) Handles RequestNetworkKeyButton.Click
        RequestCodeLabel.Visible = True
        ActivationNoteLabel.Visible = RequestCodeLabel.Visible
        RequestLinkLabel.Visible = True
        RequestCodeBox.Visible = True
        ' The domain name is quoted so that an empty domain still appears visibly as ''.
        RequestCodeBox.Text = "Domain: '" + Environment.UserDomainName.ToString + "'"
        Dim vyear As String
        vyear = VersionYear
        ' Message must specify who is asking.
        Try
            Process.Start(New ProcessStartInfo("mailto:support@toolvendor.example?subject=" _
                    & "ZenvaRex Tools for Revit " + vyear + " Network Registration for domain: '" _
                    + Environment.UserDomainName.ToString + "'") With {.UseShellExecute = True})
        Catch ex As Exception
            ' Could not start the application.
            MsgBox("Unable to start email.  Please send Registration request for domain: '" _
                   + Environment.UserDomainName.ToString + "' to support@toolvendor.example", MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal, "Email error")

        End Try
    End Sub

    ''' <summary>
    ''' Resends whatever `RequestCodeBox` currently holds. That may be the machine request code or
    ''' the domain text, depending on which request button ran last.
    ''' </summary>
    Private Sub RequestLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles RequestLinkLabel.LinkClicked
        Dim vyear As String
        vyear = VersionYear
        Try
            Process.Start(New ProcessStartInfo("mailto:support@toolvendor.example?subject=" _
                        & "ZenvaRex Tools for Revit " + vyear + " Registration: " & RequestCodeBox.Text) With {.UseShellExecute = True})
        Catch ex As Exception
            ' Could not start the application.
            MsgBox("Unable to start email.  Please send Registration request code: " _
                   & RequestCodeBox.Text & " to support@toolvendor.example",
                   MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal, "Email error")

        End Try
    End Sub

    ''' <summary>
    ''' Writes the embedded installer resource into a fixed subfolder of the user's Documents
    ''' folder, then launches it through the shell and closes the form.
    ''' </summary>
    Private Sub SiteKeyLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles SiteKeyLinkLabel.LinkClicked
        Dim startPath As String
        Dim folderPath As String
        startPath = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        folderPath = startPath & "\BradeRia Files\Updates\"
        ' The directory is created first so that `WriteAllBytes` has a folder to write into. The
        ' call succeeds when the folder already exists.
        FileIO.FileSystem.CreateDirectory(folderPath)
        Dim FileName As String = ""
        Try
            FileName = folderPath & "2025BradeRiaSiteKeyRegister.exe"
            ' `WriteAllBytes` overwrites any file of the same name left by an earlier run.
            System.IO.File.WriteAllBytes(FileName, My.Resources._2025BradeRiaSiteKeyRegister)
            Dim startInfo As New ProcessStartInfo
            startInfo.UseShellExecute = True
            startInfo.FileName = FileName
            Process.Start(startInfo)
            Me.Close()
        Catch ex As Exception
            ' `FileName` is empty here only if the exception came before it was assigned;
            ' otherwise the message shows the full path that failed.
            MsgBox("Unable to start: " + FileName + ".  Check that you have the " _
                   + "necessary permissions.", MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal, "Unable to start application")
        End Try
    End Sub
End Class
