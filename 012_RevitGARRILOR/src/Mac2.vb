Imports System.Drawing
Imports System.Management
Imports System.Net.NetworkInformation
Imports System.Text
Imports System.Windows.Forms
Imports Microsoft.Win32

''' <summary>
''' Decides whether the program may run by checking licence keys and returns a status of 1
''' (licensed), 2 (time-limited with days left) or 3 (expired, invalid or error). get_status is the
''' entry point: it tries a network key, then a single-computer key, then two stored machine
''' fingerprints, and if no key exists it generates and stores a request code. It then decodes the
''' stored key into a start date and a duration and compares them with the clock and with a last-run
''' stamp ("IDD"). Key storage uses the per-user VB settings under "CSLP" plus the year, and also
''' the machine registry for network keys. Every key decoder uses the same steps: drop the last hex
''' digit as a shift count, rotate the bits left, keep every other hex character, then read fields
''' at fixed positions.
''' </summary>
Public Module Mac2

    ''' <summary>
    ''' Returns the MAC of the first Ethernet adapter, or of the first adapter of any type, as six
    ''' two-character groups separated by two spaces.
    ''' </summary>
    Function GetMAC() As String
        GetMAC = ""
        Dim adapters() As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces()

        'First, get any actual ethernet ports (first address range) - otherwise try alternates
        For Each adapter As NetworkInterface In adapters
            If adapter.NetworkInterfaceType = NetworkInterfaceType.Ethernet Then
                GetMAC = adapter.GetPhysicalAddress.ToString
                Exit For

            End If
        Next

        ' The fallback takes whatever adapter is listed first, whatever its type; with no adapters
        ' at all the result stays empty.
        If GetMAC = "" Then
            For Each adapter As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                GetMAC = adapter.GetPhysicalAddress.ToString
                Exit For
            Next
        End If

        ' Example: "001122AABBCC" becomes "00  11  22  AA  BB  CC". With an empty address each Mid
        ' returns "", leaving only the ten separator spaces.
        GetMAC = Mid(GetMAC, 1, 2) & "  " & Mid(GetMAC, 3, 2) & "  " & Mid(GetMAC, 5, 2) & "  " & Mid(GetMAC, 7, 2) & "  " & Mid(GetMAC, 9, 2) & "  " & Mid(GetMAC, 11, 2)

    End Function

    ''' <summary>
    ''' RunSilent suppresses every message box and the trial popup, so the status can be queried
    ''' without any UI.
    ''' </summary>
    Function get_status(ByVal YearNum As String, ByVal RunSilent As Boolean) As Integer
        Try
            'THIS ISN'T ABOUT THE TIME LIMIT...

            'test Network
            If IsNetworkLicense(readNetREG(YearNum), YearNum) = "Success" Then
                ' A valid network key returns 1 straight away, skipping the date checks and the
                ' fingerprint writes below.
                get_status = 1 'licensed
                Exit Function
            End If

            Dim RegKey As String
            Dim dur As Object

            'test single computer - that includes trial options
            If IsIndividualLicense(readREG(YearNum), YearNum) = "Success" Then
                ' This does not exit: an individual key still goes through the date decoding
                ' below, which can turn the 1 into 2 or 3.
                get_status = 1
            ElseIf MatchProc(YearNum) = True Then
                ' A processor fingerprint written on an earlier fully licensed run also counts,
                ' and the key dates are still checked below.
                get_status = 1
            ElseIf MatchDomainUser(YearNum) = True Then
                ' The domain/user fingerprint is the last alternative before falling back to
                ' generating a request code.
                get_status = 1
            Else
                ' get_status is still 0 here, so the final branch can only return 2 or 3 for this
                ' path.
                Dim RegNum As String = ""

                'Since there's no trial code set, it's the first time this computer is running this program
                'Create an ID string to send to us to create a trial code for this computer
                RegKey = readREG(YearNum)
                ' A request code is built only when no key is stored at all; an invalid stored key
                ' skips this step and fails during decoding.
                If RegKey = "" Then
                    Dim AR1 As Integer = 1
                    ' Builds 36 random hex digits; only the first 12 are used, as two six-digit
                    ' runs.
                    Do
                        RegNum = RegNum & Hex(Int(15 * Rnd()))
                        AR1 += 1
                    Loop While AR1 <= 36
                    Dim RegD As String = Date.Now.ToString("MM/dd/yyyy")

                    RegD = RegD.Replace(", ", "/")
                    ' Month, day and year are turned into hex. Day is padded to two digits below
                    ' 16, so regd2 is always two characters (7 becomes "07", 20 becomes "14");
                    ' year 2024 becomes "7E8".
                    Dim regM As String = Hex(Mid(RegD, 1, 2))
                    Dim regd1 As Integer = Int(Mid(RegD, 4, 2))
                    Dim regd2 As String
                    If regd1 < 16 Then
                        regd2 = "0" & Hex(Mid(RegD, 4, 2))
                    Else
                        regd2 = Hex(Mid(RegD, 4, 2))
                    End If
                    Dim regy As String = Hex(Mid(RegD, 7, 4))
                    Dim notD As String = "01E"
                    ' YearNum is added numerically to 2000, so "22" gives 2022 and the hex string
                    ' "7E6".
                    Dim notY As String = Hex(2000 + YearNum)
                    Dim rand1 As String = RegNum.Substring(0, 6)
                    Dim rand2 As String = RegNum.Substring(6, 6)
                    ' Month (1 char), the two random runs and single digits of the other fields
                    ' are placed at fixed positions, giving 24 characters. That is why every
                    ' decoder requires at least 24 characters and reads its fields by position.
                    Dim RegCode As String = regM & Mid(notY, 2, 1) & rand1 & Mid(regd2, 1, 1) & Mid(notD, 3, 1) & Mid(notY, 3, 1) & Mid(regy, 1, 1) & Mid(notD, 1, 1) & Mid(regy, 3, 1) & rand2 & Mid(notY, 1, 1) & Mid(notD, 2, 1) & Mid(regd2, 2, 1) & Mid(regy, 2, 1)

                    'now overlay some randomness
                    Dim RegNUM2 As String = ""
                    ' After each character a random hex digit is added, doubling the length to 48;
                    ' the decoders drop it again by keeping only the even-index characters.
                    For Each c As Char In RegCode
                        RegNUM2 &= c & Hex(Int(15 * Rnd()))
                    Next
                    RegCode = RegNUM2
                    ' n is 1, 2 or 3.
                    Dim n As Integer = Int(Rnd() * 3) + 1

                    Dim aBytes() As Byte
                    aBytes = HexStringToByteArray(RegCode)
                    ' Rotates the whole byte array right by n bits and appends n+12 as the last
                    ' hex digit (D, E or F). The decoders subtract 12 from it to rotate back by
                    ' the same amount.
                    aBytes = CircularBitShiftRight(aBytes, n)
                    RegCode = ByteArrayToHexString(aBytes) & Hex(n + 12)
                    RegCode = RegCode.ToUpper
                    dur = RegCode
                    ' Stored as the computer's key, so the decode below runs on this fresh request
                    ' code.
                    SaveSetting("CSLP" & YearNum, "reg_key", "Reg_num", dur)
                End If
            End If

            ' Re-read so that the key just generated, or one saved earlier by setREG, is the one
            ' decoded.
            RegKey = readREG(YearNum)

            Dim TestKey As String

            TestKey = RegKey
            ' The shift count comes from the last hex digit minus 12. A digit of C or lower gives
            ' a count below 1 and is treated as expired. An empty key makes Substring throw, and
            ' the outer Catch returns 3.
            Dim Prepend As Integer = CInt("&H" & TestKey.Substring(Len(TestKey) - 1, 1)) - 12
            If Prepend < 1 Then
                get_status = 3
                'Run as if the program has expired already
                Exit Function
            End If

            TestKey = TestKey.Substring(0, Len(TestKey) - 1)
            Dim BArray() As Byte
            BArray = HexStringToByteArray(TestKey)
            ' HexStringToByteArray returns Nothing for odd-length or non-hex input.
            If BArray Is Nothing Then
                get_status = 3
                Exit Function
            End If
            Dim dBytes() As Byte
            ' Rotating left by the same count undoes the right rotation applied when the code was
            ' built.
            dBytes = CircularBitShiftLeft(BArray, Prepend) 'Shift back to fight the encoding shift
            Dim dChrs As String
            dChrs = ByteArrayToHexString(dBytes)
            Dim regstring As String = ""
            Dim a7 As Integer = 0
            ' Even indices (0, 2, 4…) hold the real characters; odd indices are random filler.
            For Each c As Char In dChrs
                If a7 Mod 2 = 0 Then 'just take characters 1,3,5, etc...
                    regstring += c
                End If
                a7 += 1
            Next
            dChrs = regstring
            ' Fewer than 24 characters means the fixed positions below do not exist.
            If Len(dChrs) < 24 Then
                get_status = 3
                'Run as if the program has expired already
                Exit Function
            End If
            Dim reg3 As String = Mid(dChrs, 21, 1) & Mid(dChrs, 2, 1) & Mid(dChrs, 11, 1)
            Dim reg4 As String = Mid(dChrs, 12, 1) & Mid(dChrs, 24, 1) & Mid(dChrs, 14, 1)
            ' Fields read as hex: reg1 is the month (1 digit), reg2 the day (2), reg4 the year (3)
            ' and reg5 the duration in days (3). For example, reg4 "7E8" gives 2024.
            Dim reg1 As String = Mid(dChrs, 1, 1)
            Dim reg2 As String = Mid(dChrs, 9, 1) & Mid(dChrs, 23, 1)
            Dim reg5 As String = Mid(dChrs, 13, 1) & Mid(dChrs, 22, 1) & Mid(dChrs, 10, 1)

            'User MAC
            Dim reg6 As String = StrReverse(Mid(dChrs, 15, 6) & Mid(dChrs, 3, 6))

            ' These values are held as decimal strings and converted back implicitly by the
            ' DateTime constructor and by the comparisons below.
            Dim trial2 As String = CInt("&H" & reg1)
            Dim trial3 As String = CInt("&H" & reg2)
            Dim trial1 As String = CInt("&H" & reg4)
            Dim trial4 As String = CInt("&H" & reg5)

            Dim GoLate As DateTime
            Dim trial5 As DateTime
            Dim ExpireDate As DateTime
            Try
                ' An impossible date, such as month 0 or day 40, throws and is reported as
                ' expired.
                trial5 = New DateTime(trial1, trial2, trial3)
                ' The expiry date is the start date plus the duration in days.
                ExpireDate = DateAdd(DateInterval.Day, CInt(trial4), trial5)

            Catch ex As Exception
                get_status = 3
                Exit Function
            End Try

            ' IDD is the last-run stamp written by setRegD: month in 1 hex digit, day in 2 and
            ' year in 3. So "A0F7E8" reads as month 10, day 15, year 2024.
            dur = GetSetting("CSLP" & YearNum, "reg_key", "IDD", "")
            If dur = "" Then
                ' Without a stamp, today is used, so the clock-rollback check below cannot fail on
                ' a first run.
                GoLate = Today
            Else
                GoLate = New DateTime(CInt("&H" & Mid(dur, 4, 3)), CInt("&H" & Mid(dur, 1, 1)), CInt("&H" & Mid(dur, 2, 2)))
            End If

            'regular expired code, but not networked (want people in network to be able to unlock series of codes by going yearly)

            If trial4 > 400 And get_status = 1 Then
                ' A duration above 400 together with an earlier match counts as a full licence.
                ' The date is stamped and both fingerprints are written, so later runs match
                ' through MatchProc or MatchDomainUser, and the function returns 1 without the
                ' clock checks.
                setRegD(YearNum)
                CheckOrCreateProc(YearNum)
                CreateDomainUser(YearNum)
                Exit Function
            End If

            ' setRegD stamps the date on each passing run, so a stamp later than now means the
            ' clock was moved back.
            If DateDiff("d", GoLate, Date.Now) < 0 Then
                If Not RunSilent Then
                    MsgBox("The date on this computer has been tampered with and this program will be disabled." &
                       "  Please correct the date or contact Morgan Ellis for more information.", MsgBoxStyle.OkOnly, "BradeRia License")
                End If
                get_status = 3
                Exit Function
            End If
            ' Only durations under 400 can expire. A duration of exactly 400 fails both this test
            ' and the one above and ends up in the final Else branch.
            If DateDiff("d", Today, ExpireDate) < 0 And trial4 < 400 Then
                If Not RunSilent Then
                    MsgBox("Your trial has expired.  Please register this computer or contact support to extend your trial.", MsgBoxStyle.OkOnly, "BradeRia License")
                End If
                get_status = 3
                setRegD(YearNum)
                Exit Function
            End If
            ' A time-limited key with fewer than 400 days remaining returns 2 and shows the
            ' remaining day count.
            If DateDiff("d", Today, ExpireDate) < 400 And trial4 < 400 Then

                If Not RunSilent Then
                    Dim FF = New ModelessMessage("You have " & DateDiff("d", Today, ExpireDate) & " days left in your trial/registration.  Click the 'Licensing/Activation' button on the toolbar to activate a purchased license or to purchase a license." & vbCrLf & vbCrLf & "Note: This message can be ignored and will automatically close.", "BradeRia License is in Trial Mode", 0.75, 7)

                    ' Manual start position is needed for the Location set below to take effect;
                    ' the form is placed in the bottom-right corner of its screen's working area.
                    FF.StartPosition = FormStartPosition.Manual
                    Try
                        ' position is bottom right
                        Dim area As Rectangle = Screen.GetWorkingArea(FF)
                        FF.Location = New Point(area.Right - FF.Size.Width, area.Bottom - FF.Size.Height)
                    Catch ex As Exception
                        ' If positioning fails, the form is still shown at its default location.
                        Dim harg As String = ex.Message
                    End Try
                    FF.Show()
                End If
                get_status = 2
                setRegD(YearNum)
            Else
                ' Here the key is not time-limited: an earlier match keeps 1 and refreshes the
                ' stamp, and anything else ends as 3.
                If get_status = 1 Then
                    get_status = 1
                    setRegD(YearNum)
                Else
                    get_status = 3
                End If
            End If
        Catch ex As Exception
            ' Any unexpected error, including a malformed stored key, is treated as expired.
            get_status = 3
        End Try
    End Function

    ''' <summary>
    ''' Validates a network key. Unlike the individual key, the hex string is reversed before
    ''' decoding and the decoded bytes are read as UTF-8 text, not hex. It returns "Success" only
    ''' when the embedded domain matches the current user domain (ignoring case) and the embedded
    ''' year equals 2000 plus RevitYear.
    ''' </summary>
    Function IsNetworkLicense(ByVal HexKeyString As String, ByVal RevitYear As Integer) As String
        Try
            If HexKeyString Is Nothing Then Return "Network Key Failed."
            If HexKeyString.Length < 4 Then Return "Network Key Failed."
            ' The last hex digit minus 12 is the rotation count, as in the other decoders.
            Dim Prepend As Integer = CInt("&H" & Mid$(HexKeyString, Len(HexKeyString), 1)) - 12
            If Prepend < 1 Then Return "Network Key Invalid."
            HexKeyString = Reverse(HexKeyString.Substring(0, Len(HexKeyString) - 1))
            Dim BArray() As Byte = HexStringToByteArray(HexKeyString)

            If BArray Is Nothing Then Return "Invalid Network Entry"
            Dim dBytes() As Byte = CircularBitShiftLeft(BArray, Prepend)
            ' After rotating back, the bytes are text, and filler characters sit at odd indices.
            Dim dChrs As String = ByteArrayToStr(dBytes)
            Dim regstring As String = ""
            Dim a7 As Integer = 0
            For Each c As Char In dChrs
                If a7 Mod 2 = 0 Then 'just take characters 1,3,5, etc...
                    regstring += c
                End If
                a7 += 1
            Next
            dChrs = regstring
            ' At least five characters are needed: a domain of one or more characters plus a
            ' four-character year.
            If dChrs.Length - 4 <= 0 Then Return "Invalid Network Key"
            'set a longer name to cover our bases
            Dim Domain As String, Year As String
            ' Above eight characters, the year digits sit at indices 1, 3, len-4 and len-2, and
            ' the domain is the rest. For example, "A2B0CD2E4F" gives domain "ABCDEF" and year
            ' "2024". With five to eight characters, the year is simply the last four.
            If dChrs.Length - 4 > 4 Then
                Domain = dChrs.Substring(0, 1) & dChrs.Substring(2, 1) & dChrs.Substring(4, dChrs.Length - 8) & dChrs.Substring(dChrs.Length - 3, 1) & dChrs.Substring(dChrs.Length - 1, 1)
                Year = dChrs.Substring(1, 1) & dChrs.Substring(3, 1) & dChrs.Substring(dChrs.Length - 4, 1) & dChrs.Substring(dChrs.Length - 2, 1)
            Else
                Domain = dChrs.Substring(0, dChrs.Length - 4)
                Year = dChrs.Substring(dChrs.Length - 4)
            End If

            'if string is same as computer domain name - then good - if not - then fail.
            Try
                ' Year is a string compared with an integer, so it is converted first; a
                ' non-numeric year throws and returns "Failed.".
                If Domain.ToUpper = Environment.UserDomainName.ToString.ToUpper And Year = 2000 + RevitYear Then
                    Return "Success"

                ElseIf Domain.ToUpper = Environment.UserDomainName.ToString.ToUpper And Not Year = 2000 + RevitYear Then
                    ' The right domain with a different year is the only case that shows a message
                    ' box, whatever the caller passes for RunSilent.
                    MsgBox("This registration code is for Revit " & Year & ".  Please request a new network key for Revit " & 2000 + RevitYear & ".", MsgBoxStyle.OkOnly, "Revit Version Conflict")
                    Return "Wrong Version"
                Else
                    Return "Failed."
                End If

            Catch ex As Exception
                Return "Failed."
            End Try
        Catch ex As Exception
            Return "Failed."
        End Try
    End Function

    ''' <summary>
    ''' Works in BitArray index order, where index 0 is the lowest bit of the first byte. Each bit
    ''' moves ShiftAmount places up, and the top bits wrap to index 0, so one byte 0x01 shifted by 1
    ''' gives 0x02. ShiftAmount must not exceed the total bit count.
    ''' </summary>
    Public Function CircularBitShiftRight(ByVal MyBytes() As Byte, ByVal ShiftAmount As Integer) As Byte()
        ' Fastest way I know how to do this without using a long (or BigInteger) and shifting.
        Dim ShiftMe As BitArray = New BitArray(MyBytes)
        Dim Shifted As BitArray = New BitArray(ShiftMe.Length)
        For x As Integer = 0 To ShiftAmount - 1
            Shifted(x) = ShiftMe(ShiftMe.Length - ShiftAmount + x)
        Next
        For x As Integer = 0 To ShiftMe.Length - 1 - ShiftAmount
            Shifted(ShiftAmount + x) = ShiftMe(x)
        Next
        Return BitArrayToByteArray(Shifted)
    End Function

    ''' <summary>
    ''' The inverse of CircularBitShiftRight: each bit moves ShiftAmount places down, and the low
    ''' bits wrap to the top. One byte 0x01 shifted by 1 gives 0x80.
    ''' </summary>
    Public Function CircularBitShiftLeft(ByVal MyBytes() As Byte, ByVal ShiftAmount As Integer) As Byte()
        ' Fastest way I know how to do this without using a long (or BigInteger) and shifting.
        Dim ShiftMe As BitArray = New BitArray(MyBytes)
        Dim Shifted As BitArray = New BitArray(ShiftMe.Length)
        For x As Integer = 0 To ShiftAmount - 1
            Shifted(ShiftMe.Length - ShiftAmount + x) = ShiftMe(x)
        Next
        For x As Integer = 0 To ShiftMe.Length - 1 - ShiftAmount
            Shifted(x) = ShiftMe(ShiftAmount + x)
        Next
        Return BitArrayToByteArray(Shifted)
    End Function

    Public Function StrToByteArray(ByVal str As String) As Byte()
        Dim encoding As New System.Text.UTF8Encoding()
        Return encoding.GetBytes(str)
    End Function

    ''' <summary>
    ''' Reverses the characters; IsNetworkLicense and IsIndividualLicense use it to undo reversed
    ''' key segments.
    ''' </summary>
    Function Reverse(ByVal value As String) As String
        Dim ar() As Char = value.ToCharArray
        Array.Reverse(ar)
        Return New String(ar)
    End Function

    Public Function ByteArrayToStr(ByVal dBytes() As Byte) As String
        Dim encoding As New System.Text.UTF8Encoding()
        Return encoding.GetString(dBytes)
    End Function

    ''' <summary>
    ''' Bits built from whole bytes are always a multiple of 8, so the division gives an exact upper
    ''' bound.
    ''' </summary>
    Public Function BitArrayToByteArray(ByVal bits As BitArray) As Byte()
        Dim bytes((bits.Length / 8) - 1) As Byte
        bits.CopyTo(bytes, 0)
        Return bytes
    End Function

    ''' <summary>
    ''' Each byte becomes two lowercase hex digits; callers upper-case the result where case
    ''' matters.
    ''' </summary>
    Public Function ByteArrayToHexString(ByVal ba As Byte()) As String
        Dim hex As StringBuilder = New StringBuilder(ba.Length * 2)
        For Each b As Byte In ba
            hex.AppendFormat("{0:x2}", b)
        Next
        Return hex.ToString()
    End Function

    ''' <summary>
    ''' Returns Nothing when a pair is not valid hex, or when the length is odd (the last Substring
    ''' throws). An empty string gives an empty array.
    ''' </summary>
    Public Function HexStringToByteArray(ByVal hex As String) As Byte()
        Dim len As Integer = hex.Length
        Try
            Dim bytes(len \ 2 - 1) As Byte
            For i As Integer = 0 To len - 1 Step 2
                bytes(i \ 2) = Convert.ToByte(hex.Substring(i, 2), 16)
            Next
            Return bytes
        Catch ex As Exception
            ' whoops, tampered data
        End Try
    End Function

    ''' <summary>
    ''' Stamps today as the IDD last-run value that get_status reads back. TallyDigit records the
    ''' last step reached, so a failure message shows where the date parsing broke.
    ''' </summary>
    Function setRegD(ByVal YearNum As String)
        'IDD will be date in location based format.

        Dim TallyDigit As String = ""
        Dim RegD As String = ""

        Try
            TallyDigit = "1"
            RegD = Date.Now.ToString("MM/dd/yyyy")
            RegD = RegD.Replace(", ", "/")

            TallyDigit = "2"
            Dim regM As String = Hex(Mid(RegD, 1, 2))
            TallyDigit = "3"
            Dim regd1 As Integer = Int(Mid(RegD, 4, 2))
            Dim regd2 As String
            TallyDigit = "4"
            If regd1 < 16 Then
                TallyDigit = "5a"
                regd2 = "0" & Hex(Mid(RegD, 4, 2))
            Else
                TallyDigit = "b"
                regd2 = Hex(Mid(RegD, 4, 2))
            End If
            TallyDigit = "6"
            Dim regy As String = Hex(Mid(RegD, 7, 4))
            TallyDigit = "7"
            Dim rtest As Object = GetSetting("CSLP" & YearNum, "reg_key", "IDD", "")
            TallyDigit = "8"
            ' Example: October 15, 2024 becomes "A" & "0F" & "7E8" = "A0F7E8".
            rtest = regM & regd2 & regy
            TallyDigit = "9"
            SaveSetting("CSLP" & YearNum, "reg_key", "IDD", rtest)
        Catch ex As Exception
            Dim TxtDate As String = ""
            ' Failures come from the culture-formatted date not splitting into numeric month, day
            ' and year at the expected positions.
            MsgBox("Regional settings error: " & TallyDigit & ", " & RegD & " " & ex.Message, MsgBoxStyle.OkOnly, "Regional settings error")

        End Try
    End Function

    ''' <summary>
    ''' Writes the processor fingerprint only if none is stored, so the first value is kept.
    ''' </summary>
    Public Sub CheckOrCreateProc(YearNum As String)
        Try
            Dim rp As Object = GetSetting("CSLP" & YearNum, "reg_key", "proc")
            If rp = "" Then
                'build if it does not exist
                Dim cpu As String = System.String.Empty
                Dim oSelectQuery As New System.Management.SelectQuery("Win32_processor")
                Dim oSearcher As New System.Management.ManagementObjectSearcher(oSelectQuery)
                For Each oDescriptor As ManagementObject In oSearcher.Get()
                    cpu = oDescriptor("processorId").ToString()
                Next

                If cpu.Length > 4 Then
                    ' The first four characters move to the end, with YearNum between: "ABCD1234"
                    ' with "22" gives "123422ABCD".
                    cpu = cpu.Substring(4) & YearNum & cpu.Substring(0, 4)
                    Dim CpuName = ""
                    For Each c As Char In cpu
                        Randomize()
                        ' A random hex digit follows each character, matching the filler that
                        ' MatchProc skips.
                        CpuName &= c & Hex(Int(15 * Rnd()))
                    Next
                    cpu = CpuName
                    rp = cpu
                    SaveSetting("CSLP" & YearNum, "reg_key", "proc", rp)
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the same transformed processor ID and compares it with the stored value after
    ''' dropping the odd-index filler. A missing setting or any error returns False.
    ''' </summary>
    Public Function MatchProc(YearNum As String) As Boolean
        Try
            Dim rp As Object = GetSetting("CSLP" & YearNum, "reg_key", "proc")
            If rp = "" Then
                Return False
            End If
            Dim cpu As String = String.Empty
            Dim oSelectQuery As New System.Management.SelectQuery("Win32_Processor")
            Dim oSearcher As New System.Management.ManagementObjectSearcher(oSelectQuery)
            For Each oDescriptor As ManagementObject In oSearcher.Get()
                cpu = oDescriptor.Item("processorId").ToString()
                ' Only the first processor reported is used.
                Exit For
            Next

            If cpu.Length > 4 Then
                cpu = cpu.Substring(4) & YearNum & cpu.Substring(0, 4)
                Dim CpuName = ""

                Dim j = 0
                For Each c As Char In rp
                    If j Mod 2 = 0 Then
                        CpuName &= c
                    End If
                    j += 1
                Next

                If CpuName = cpu Then
                    Return True
                End If
            End If
            Return False

        Catch ex As Exception

            Dim harg As String = ex.Message

        End Try
    End Function

    ''' <summary>
    ''' Rewrites the "dsr" fingerprint on every call. Each character of domain, year and user name
    ''' becomes its character code in lowercase hex, followed by one random hex digit. Codes are
    ''' assumed to be two hex digits wide; MatchDomainUser reads them in three-character steps.
    ''' </summary>
    Public Sub CreateDomainUser(ByVal YearNum As String)
        Try
            Dim rp As Object = GetSetting("CSLP" & YearNum, "reg_key", "dsr")
            Dim domain As String = Environment.UserDomainName.ToString.ToUpper
            Dim username As String = Environment.UserName.ToString.ToUpper
            If Not domain = "" And Not username = "" Then
                Dim CpuName = domain & YearNum & username
                Dim b As String = ""
                For Each c As Char In CpuName
                    Dim ch As String = Convert.ToString(Convert.ToInt32(c), 16)
                    Randomize()
                    b &= ch & Hex(Int(15 * Rnd()))
                Next
                CpuName = b
                rp = CpuName
                SaveSetting("CSLP" & YearNum, "reg_key", "dsr", rp)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Every third position starts a two-digit character code. For example, "41x42y" decodes to
    ''' "AB". This is compared with the current domain, year and user name.
    ''' </summary>
    Public Function MatchDomainUser(ByVal YearNum As String) As Boolean
        Try
            Dim rp As Object = GetSetting("CSLP" & YearNum, "reg_key", "dsr")
            If rp = "" Then
                Return False
            End If
            Dim domain As String = Environment.UserDomainName.ToString.ToUpper
            Dim username As String = Environment.UserName.ToString.ToUpper
            If Not domain = "" And Not username = "" Then
                Dim CpuName = domain & YearNum & username
                Dim b As String = ""
                Dim j = 0
                For Each c As Char In rp
                    If j Mod 3 = 0 Then
                        b &= Convert.ToChar(Convert.ToUInt32(rp.ToString.Substring(j, 2), 16))
                    End If
                    j += 1
                Next
                If b = CpuName Then
                    Return True
                End If
            End If
            Return False

        Catch ex As Exception

            Dim harg As String = ex.Message

        End Try
    End Function

    ''' <summary>
    ''' Validates a single-computer key. It decodes the key the same way as get_status, then checks
    ''' two fields: reg6, built from characters 3–8 and 15–20 and reversed, must equal the MAC of
    ''' any local adapter, and reg3 must hold the year in hex. For example, "7E6" is 2022, which
    ''' matches Yearnum 22.
    ''' </summary>
    Function IsIndividualLicense(ByVal chkstr As String, ByVal Yearnum As Integer) As String
        Try
            If chkstr Is Nothing Then Return "Key Failed."
            If chkstr.Length < 4 Then Return "Key Failed."

            Dim MACad As New List(Of String)
            Dim adapters() As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces()
            Dim adapter As NetworkInterface
            For Each adapter In adapters
                MACad.Add(adapter.GetPhysicalAddress.ToString.ToUpper)
            Next

            Dim Code = chkstr
            Dim Prepend As Integer
            Try
                ' A last character that is not a hex digit throws and is reported as invalid.
                Prepend = CInt("&H" & Code.Substring(Len(Code) - 1, 1)) - 12
            Catch ex As Exception
                Return "Entry Invalid"

            End Try
            If Prepend < 1 Then Return "Entry Invalid"

            Code = Code.Substring(0, Len(Code) - 1)
            Dim BArray() As Byte
            BArray = HexStringToByteArray(Code)
            If BArray Is Nothing Then Return "Invalid Entry"
            Dim dBytes() As Byte
            dBytes = CircularBitShiftLeft(BArray, Prepend) 'Shift back to fight the encoding shift
            Dim dChrs As String
            dChrs = ByteArrayToHexString(dBytes)
            Dim regstring As String = ""
            Dim a7 As Integer = 0
            For Each c As Char In dChrs
                If a7 Mod 2 = 0 Then 'just take characters 1,3,5, etc...
                    regstring += c
                End If
                a7 += 1
            Next

            dChrs = regstring.ToUpper
            If Len(dChrs) < 24 Then Return "Invalid Key"
            Dim reg3 As String = Mid(dChrs, 21, 1) & Mid(dChrs, 2, 1) & Mid(dChrs, 11, 1)
            Dim reg4 As String = Mid(dChrs, 12, 1) & Mid(dChrs, 24, 1) & Mid(dChrs, 14, 1)
            Dim reg1 As String = Mid(dChrs, 1, 1)
            Dim reg2 As String = Mid(dChrs, 9, 1) & Mid(dChrs, 23, 1)
            Dim reg5 As String = Mid(dChrs, 13, 1) & Mid(dChrs, 22, 1) & Mid(dChrs, 10, 1)
            'User MAC
            Dim reg6 As String = Reverse(Mid(dChrs, 15, 6) & Mid(dChrs, 3, 6))

            ' MACs are compared upper-cased, because PhysicalAddress text has no separators.
            If MACad.Contains(reg6.ToUpper) And Yearnum = CInt("&H" & reg3) - 2000 Then
                Return "Success"
            Else
                Return "Fail"
            End If


        Catch ex As Exception
            Return "Key Failed."
        End Try
    End Function

    ''' <summary>
    ''' Decodes the entered key, silently ignoring it if it is malformed, and stores the raw key as
    ''' Reg_num. It does not check the MAC or year. There is no Try here, so an impossible date in
    ''' the key raises to the caller before anything is saved.
    ''' </summary>
    Sub setREG(ByVal chkstr As String, ByVal YearNum As String)

        Dim Code = chkstr
        Dim Prepend As Integer = CInt("&H" & Code.Substring(Len(Code) - 1, 1)) - 12
        If Prepend < 1 Then Exit Sub

        Code = Code.Substring(0, Len(Code) - 1)
        Dim BArray() As Byte
        BArray = HexStringToByteArray(Code)
        If BArray Is Nothing Then Exit Sub
        Dim dBytes() As Byte
        dBytes = CircularBitShiftLeft(BArray, Prepend) 'Shift back to fight the encoding shift
        Dim dChrs As String
        dChrs = ByteArrayToHexString(dBytes)
        Dim regstring As String = ""
        Dim a7 As Integer = 0
        For Each c As Char In dChrs
            If a7 Mod 2 = 0 Then 'just take characters 1,3,5, etc...
                regstring += c
            End If
            a7 += 1
        Next

        dChrs = regstring.ToUpper
        If Len(dChrs) < 24 Then Exit Sub
        Dim reg3 As String = Mid(dChrs, 21, 1) & Mid(dChrs, 2, 1) & Mid(dChrs, 11, 1)
        Dim reg4 As String = Mid(dChrs, 12, 1) & Mid(dChrs, 24, 1) & Mid(dChrs, 14, 1)
        Dim reg1 As String = Mid(dChrs, 1, 1)
        Dim reg2 As String = Mid(dChrs, 9, 1) & Mid(dChrs, 23, 1)
        Dim reg5 As String = Mid(dChrs, 13, 1) & Mid(dChrs, 22, 1) & Mid(dChrs, 10, 1)
        'User MAC
        Dim reg6 As String = Reverse(Mid(dChrs, 15, 6) & Mid(dChrs, 3, 6))

        Dim reg1s As String = CInt("&H" & reg1)
        Dim reg2s As String = CInt("&H" & reg2)
        Dim reg3s As String = CInt("&H" & reg4)
        Dim reg4s As String = CInt("&H" & reg5)

        Dim trial5 As DateTime
        Dim today As DateTime
        trial5 = New DateTime(reg3s, reg1s, reg2s)
        ' Despite its name, today holds the end date: the start date plus the duration.
        today = DateAdd(DateInterval.Day, CInt(reg4s), trial5)

        Dim rtest As Object = GetSetting("CSLP" & YearNum, "reg_key", "Reg_num", "")
        rtest = chkstr
        SaveSetting("CSLP" & YearNum, "reg_key", "Reg_num", rtest)
        ' A duration of 400 or more is shown without an end date, matching the full-licence rule
        ' in get_status.
        If reg4s >= 400 Then
            MsgBox("Your computer is now registered.", MsgBoxStyle.OkOnly, "BradeRia Licensing")
        Else
            MsgBox("Your computer is now registered and will run this program until " & today, MsgBoxStyle.OkOnly, "BradeRia Licensing")
        End If

    End Sub

    ''' <summary>
    ''' Stores the network key exactly as given; nothing is decoded or checked here.
    ''' </summary>
    Sub setNetKeyREG(ByVal chkstr As String, ByVal YearNum As String)

        'Save the netkey after it passes

        Dim rtest As Object = GetSetting("CSLP" & YearNum, "Net_reg_key", "Reg_num", "")
        rtest = chkstr
        SaveSetting("CSLP" & YearNum, "Net_reg_key", "Reg_num", rtest)

        MsgBox("Your computer is now registered.", MsgBoxStyle.OkOnly, "BradeRia Licensing")
    End Sub

    ''' <summary>
    ''' Any settings error falls through to L0 and returns an empty string.
    ''' </summary>
    Function readREG(ByVal YearNum As String) As String
        On Error GoTo L0
        Dim rtest As Object = GetSetting("CSLP" & YearNum, "reg_key", "Reg_num", "")
        Return rtest
L0:
        Return ""
    End Function

    ''' <summary>
    ''' Looks in the per-user setting first, then in the read-only machine registry value SiteKey.
    ''' If neither has a value, the result stays an empty string.
    ''' </summary>
    Function readNetREG(ByVal YearNum As String) As String
        Try
            Dim rtest As Object = GetSetting("CSLP" & YearNum, "Net_reg_key", "Reg_num", "")
            readNetREG = rtest
            If Not readNetREG = "" Then Exit Function
        Catch ex As Exception
            readNetREG = ""
        End Try

        Try

            Dim Key3 As RegistryKey
            Key3 = Registry.LocalMachine.OpenSubKey("Software\ZenvaRexProjects\" & YearNum, False)
            If Not Key3 Is Nothing Then
                Dim Ret As Object = Key3.GetValue("SiteKey")
                If Ret IsNot Nothing Then
                    readNetREG = Ret
                    Exit Function
                End If
            End If
        Catch ex As Exception

        End Try
    End Function

End Module
