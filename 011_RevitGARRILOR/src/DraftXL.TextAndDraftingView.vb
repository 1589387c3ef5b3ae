' Turns spreadsheet-derived cell text into Revit text notes, prepares the drafting view they go
' into, and handles the form's Excel file selection and Excel cleanup. CreateOrReplaceDraftingView
' finds a non-template view by name and clears its text, curves and detail components, or creates
' a new drafting view, inside one transaction. DrawTextOnView then creates each note and, for some
' justification codes and rotations, queues a corrected position in the shared
' ListOfTextElementsToMove list instead of moving the note itself. Choosing a file fills
' ExcelFileNameTextBox, whose TextChanged handler reloads the workbook. CloseExcelWithoutSave and
' ReleaseExcel tear down the shared Excel fields.
Imports System.Math
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Exceptions

Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates one text note in CurrentView and returns it. Justification is a code from 1 to 9;
    ''' the string is compared with integers through Visual Basic's implicit conversion. TopY,
    ''' BottomY, LeftX and RightX are cell bounds in twelfths of a model unit, and each is divided
    ''' by 12 before use. Some combinations of angle and code add an entry to
    ''' ListOfTextElementsToMove with the note's original and target coordinates. The note is not
    ''' moved here, so the caller must process that list afterwards.
    ''' </summary>
    Private Function DrawTextOnView( _
        ByVal InsertionPoint As XYZ, _
        ByVal LineWidth As Double, _
        ByVal Justification As String, _
        ByVal MyAngle As Double, _
        ByVal MyText As String, _
        ByVal CurrentView As View, _
        ByVal MyDoc As Document, _
        ByVal TextTypeID As ElementId, _
        ByVal TopY As Double, _
        ByVal BottomY As Double, _
        ByVal LeftX As Double, _
        ByVal RightX As Double _
    ) As TextNote

        Dim mTextNoteOptions As New TextNoteOptions
        mTextNoteOptions.TypeId = TextTypeID
        ' Math.ATan(1) * 4 is pi, so this converts degrees to radians; for example, 90 gives about
        ' 1.5708.
        mTextNoteOptions.Rotation = MyAngle * Math.ATan(1) * 4 / 180.0
        mTextNoteOptions.KeepRotatedTextReadable = False

        'Set horizontal alignment of new text note
        If Justification = 1 Then
            mTextNoteOptions.HorizontalAlignment = Autodesk.Revit.DB.HorizontalTextAlignment.Left
        ElseIf Justification = 2 Then
            mTextNoteOptions.HorizontalAlignment = Autodesk.Revit.DB.HorizontalTextAlignment.Right
        ElseIf Justification = 3 Then
            mTextNoteOptions.HorizontalAlignment = Autodesk.Revit.DB.HorizontalTextAlignment.Center
        ElseIf Justification = 4 Then
            mTextNoteOptions.HorizontalAlignment = Autodesk.Revit.DB.HorizontalTextAlignment.Left
        ElseIf Justification = 5 Then
            mTextNoteOptions.HorizontalAlignment = Autodesk.Revit.DB.HorizontalTextAlignment.Right
        ElseIf Justification = 6 Then
            mTextNoteOptions.HorizontalAlignment = Autodesk.Revit.DB.HorizontalTextAlignment.Center
        ElseIf Justification = 7 Then
            mTextNoteOptions.HorizontalAlignment = Autodesk.Revit.DB.HorizontalTextAlignment.Left
        ElseIf Justification = 8 Then
            mTextNoteOptions.HorizontalAlignment = Autodesk.Revit.DB.HorizontalTextAlignment.Right
        ElseIf Justification = 9 Then
            mTextNoteOptions.HorizontalAlignment = Autodesk.Revit.DB.HorizontalTextAlignment.Center
        Else
            mTextNoteOptions.HorizontalAlignment = Autodesk.Revit.DB.HorizontalTextAlignment.Left
        End If
        'Revit 2018 - offset text note insertion point slightly downward
        InsertionPoint = InsertionPoint - XYZ.BasisY * 0.025 / 12
        'Create New TextNote
        Dim mNewTextNoteElement As TextNote = TextNote.Create( _
            MyDoc, _
            CurrentView.Id, _
            InsertionPoint, _
            LineWidth, _
            MyText, _
            mTextNoteOptions)

        ' For a 90 degree note, codes 2, 5 and 8 get the vertical cell middle and codes 1, 4 and 7
        ' get BottomY. Codes 4 to 6 get the horizontal middle and codes 7 to 9 get RightX; any
        ' other coordinate keeps the note's Coord. For example, code 5 with TopY=24, BottomY=0,
        ' LeftX=0 and RightX=48 targets X=2 and Y=1.
        If MyAngle = 90 Then
            'FIX BECAUSE THE SETTINGS FOR TEXT ROTATION IN A CELL ARE OFF BY 90 -- BAFFLING AF
            Dim tmpTextStruct As New TextElementToMove
            Dim TextNewLocation = mNewTextNoteElement.Coord
            tmpTextStruct.TextNewLocation = TextNewLocation
            tmpTextStruct.TextElementID = mNewTextNoteElement.Id
            tmpTextStruct.Justification = Justification
            tmpTextStruct.TextAngle = MyAngle
            tmpTextStruct.TextOriginalLocation = TextNewLocation
            If Justification = 2 Or Justification = 5 Or Justification = 8 Then
                tmpTextStruct.TextNewLocation =
                    New XYZ(TextNewLocation.X, (TopY + BottomY) / 2 / 12, TextNewLocation.Z)
            ElseIf Justification = 1 Or Justification = 4 Or Justification = 7 Then
                tmpTextStruct.TextNewLocation =
                    New XYZ(TextNewLocation.X, BottomY / 12, TextNewLocation.Z)
            End If
            If Justification = 4 Or Justification = 5 Or Justification = 6 Then
                tmpTextStruct.TextNewLocation =
                    New XYZ((LeftX + RightX) / 2 / 12, tmpTextStruct.TextNewLocation.Y, tmpTextStruct.TextNewLocation.Z)
            ElseIf Justification = 7 Or Justification = 8 Or Justification = 9 Then
                tmpTextStruct.TextNewLocation =
                    New XYZ(RightX / 12, tmpTextStruct.TextNewLocation.Y, tmpTextStruct.TextNewLocation.Z)
            End If
            ListOfTextElementsToMove.Add(tmpTextStruct)
        ElseIf MyAngle = -90 Then
            Dim tmpTextStruct As New TextElementToMove
            Dim TextNewLocation = mNewTextNoteElement.Coord
            tmpTextStruct.TextNewLocation = TextNewLocation
            tmpTextStruct.TextElementID = mNewTextNoteElement.Id
            tmpTextStruct.Justification = Justification
            tmpTextStruct.TextAngle = MyAngle
            tmpTextStruct.TextOriginalLocation = TextNewLocation
            If Justification = 2 Or Justification = 5 Or Justification = 8 Then
                tmpTextStruct.TextNewLocation =
                    New XYZ(TextNewLocation.X, (TopY + BottomY) / 2 / 12, TextNewLocation.Z)
            ElseIf Justification = 3 Or Justification = 6 Or Justification = 9 Then
                tmpTextStruct.TextNewLocation =
                    New XYZ(TextNewLocation.X, BottomY / 12, TextNewLocation.Z)
            End If
            If Justification = 4 Or Justification = 5 Or Justification = 6 Then
                tmpTextStruct.TextNewLocation =
                    New XYZ((LeftX + RightX) / 2 / 12, tmpTextStruct.TextNewLocation.Y, tmpTextStruct.TextNewLocation.Z)
            ElseIf Justification = 1 Or Justification = 2 Or Justification = 3 Then
                tmpTextStruct.TextNewLocation =
                    New XYZ(RightX / 12, tmpTextStruct.TextNewLocation.Y, tmpTextStruct.TextNewLocation.Z)
            ElseIf Justification = 7 Or Justification = 8 Or Justification = 9 Then
                tmpTextStruct.TextNewLocation =
                    New XYZ(LeftX / 12, tmpTextStruct.TextNewLocation.Y, tmpTextStruct.TextNewLocation.Z)
            End If
            ListOfTextElementsToMove.Add(tmpTextStruct)
        Else
            If (Justification = 4 Or Justification = 5 Or Justification = 6) Then
                Dim TextNewLocation = mNewTextNoteElement.Coord
                Dim tmpTextStruct As New TextElementToMove
                tmpTextStruct.TextElementID = mNewTextNoteElement.Id
                tmpTextStruct.TextOriginalLocation = TextNewLocation
                tmpTextStruct.TextNewLocation =
                    New XYZ(TextNewLocation.X, (TopY + BottomY) / 2 / 12, TextNewLocation.Z)
                tmpTextStruct.Justification = Justification
                tmpTextStruct.TextAngle = MyAngle
                ListOfTextElementsToMove.Add(tmpTextStruct)
            ElseIf (Justification = 7 Or Justification = 8 Or Justification = 9) Then
                Dim TextNewLocation = mNewTextNoteElement.Coord
                Dim tmpTextStruct As New TextElementToMove
                tmpTextStruct.TextElementID = mNewTextNoteElement.Id
                tmpTextStruct.TextOriginalLocation = TextNewLocation
                tmpTextStruct.TextNewLocation = New XYZ(TextNewLocation.X, BottomY / 12, TextNewLocation.Z)
                tmpTextStruct.Justification = Justification
                tmpTextStruct.TextAngle = MyAngle
                ListOfTextElementsToMove.Add(tmpTextStruct)
            End If
        End If

        If mNewTextNoteElement IsNot Nothing Then
            ' Sets the built-in parameter with this id to 0 on the new note.
            mNewTextNoteElement.Parameter(CType(-1006503, BuiltInParameter)) _
                .Set(0)
        End If

        DrawTextOnView = mNewTextNoteElement
    End Function
    ''' <summary>
    ''' Returns a cleared view to draw into, or Nothing. It returns Nothing when no drafting view
    ''' family type exists, when naming the new view fails, or when an exception is caught. Views
    ''' are matched by exact name among all non-template views, not only drafting views, and the
    ''' first match wins.
    ''' </summary>
    Private Function CreateOrReplaceDraftingView(ByVal MyDoc As Document, ByVal MyUIDoc As UIDocument, ByVal ViewName As String, ByVal ReplaceExisting As Boolean) As View
        'Look for existing Drafting View in this project
        If MyDoc.ActiveView.Name = ViewName Then
            Dim OpenViews = MyUIDoc.GetOpenUIViews()
            For Each MyUIView As UIView In OpenViews
                If MyUIView.ViewId <> MyDoc.ActiveView.Id Then
                    Try
                        MyUIDoc.ActiveView = MyDoc.GetElement(MyUIView.ViewId)
                    Catch ex As Exception
                    End Try
                    Exit For
                End If
            Next
        End If
        Dim mEditTransaction As New Transaction(MyDoc, "Create drafting view")
        ' Breadcrumb updated as the method progresses and shown in the error messages, so a
        ' reported code pinpoints where a failure happened.
        Dim LocationReached As String = "0"
        Try
            Dim mDraftingViewElement As View

            Try
                mEditTransaction.Start()
            Catch ex As Exception
                ' A failed start is reported but execution continues, so later Delete calls may
                ' then throw and land in the outer handler.
                MsgBox("Unable to start Revit transaction: Create drafting view.  Attempting to continue anyway.", vbOKOnly, "Transation Start Failed")
            End Try

            Dim collector As New FilteredElementCollector(MyDoc)
            Dim filter As New ElementCategoryFilter(BuiltInCategory.OST_Views)
            Dim AllViews = collector.WherePasses(filter).ToElements
            LocationReached = "A1"
            For Each ChildElement As Element In AllViews
                If TypeOf ChildElement Is View Then
                    Dim TmpView As View = ChildElement
                    LocationReached = "A2"
                    If TmpView.IsTemplate = False Then
                        If TmpView.Name = ViewName Then
                            'Found existing Drafting View
                            If ReplaceExisting = True Then
                                If MyDoc.ActiveView.Name = ViewName Then
                                    LocationReached = "A3"
                                    DeleteAllLineworkInView(TmpView)
                                    LocationReached = "A3B"
                                    mEditTransaction.Commit()

                                    LocationReached = "A4"
                                    Return TmpView
                                Else
                                    LocationReached = "A5"
                                    DeleteAllLineworkInView(TmpView)
                                    LocationReached = "A6"
                                    mEditTransaction.Commit()

                                    Return TmpView
                                End If
                            Else
                                LocationReached = "A7"
                                DeleteAllLineworkInView(TmpView)
                                LocationReached = "A8"
                                mEditTransaction.Commit()
                                Return TmpView
                            End If
                        End If
                    End If
                End If
            Next

            'Otherwise create a new Drafting View
            LocationReached = "A9"
            Dim ErrorGenerated As Boolean = False
            Dim collector2 As New FilteredElementCollector(MyDoc)
            Dim mViewFamilyTypes = collector2.OfClass(GetType(ViewFamilyType)).ToElements
            LocationReached = "A10"
            Dim FoundViewFamilyType As ViewFamilyType
            ' Takes the first ViewFamilyType whose family is Drafting; any later ones are ignored.
            For Each mViewFamilyType As Element In mViewFamilyTypes
                Dim tmpObject = TryCast(mViewFamilyType, ViewFamilyType)
                If tmpObject IsNot Nothing Then
                    LocationReached = "A11"
                    If tmpObject.ViewFamily = ViewFamily.Drafting Then
                        LocationReached = "A12"
                        FoundViewFamilyType = tmpObject
                        Exit For
                    End If
                End If
            Next
            LocationReached = "A13"
            ' Without a drafting type no view can be created, so the transaction is rolled back
            ' and nothing is returned.
            If FoundViewFamilyType Is Nothing Then
                MsgBox("Unable to create drafting view in this project.  Try creating a default drafting view manually to initialize default settings.", vbOKOnly, "Unable to Create Drafting View")
                mEditTransaction.RollBack()
                Return Nothing
            End If
            mDraftingViewElement = ViewDrafting.Create(MyDoc, FoundViewFamilyType.Id)
            LocationReached = "A14"
            Try
                ' Renaming throws when the name is not accepted, for example when it duplicates
                ' another view's name. The new view is then deleted in the same transaction, so
                ' the commit leaves no stray view behind.
                mDraftingViewElement.Name = ViewName
            Catch ex As Exception
                'Delete the newly created drafting view, because it may have not given the new view a unique
                '   name.  Instead, we'll delete the view, and exit with an error message
                MyDoc.Delete(mDraftingViewElement.Id)
                ErrorGenerated = True
                TaskDialog.Show("Error Code: " & LocationReached & vbCrLf, "Error Code: " & LocationReached & vbCrLf & ex.Message)
            End Try
            Try
                mEditTransaction.Commit()
            Catch ex As Exception
                MsgBox("Unable to end Revit transaction.  Attempting to continue anyway.", vbOKOnly, "Transation End Failed")
            End Try
            LocationReached = "Z1"
            ' When ErrorGenerated is True the function falls off the end and returns Nothing.
            If ErrorGenerated = False Then
                Return mDraftingViewElement
            End If
        Catch ex As Exception
            MsgBox("Error creating drafting view.  Please send this message to support for more information. Error code: " & LocationReached & vbCrLf & ex.Message, vbOKOnly, "Error Creating View")
            ' Rolls back only a transaction that is still open, because RollBack on one that never
            ' started or already ended would throw again.
            If mEditTransaction.HasStarted() AndAlso Not mEditTransaction.HasEnded() Then
                mEditTransaction.RollBack()
            End If
            mEditTransaction.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Deletes text notes, curve elements and detail components owned by CurrentView, in that
    ''' order. Deletion uses the class field MyDoc, so an open transaction on that document is
    ''' required. Each category gets a new collector because collector filters accumulate, and a
    ''' reused collector would intersect the class and category filters. A new collector also
    ''' reflects elements already removed by earlier deletions. ToElementIds materialises the ids
    ''' before any Delete call, so deleting does not disturb the enumeration.
    ''' </summary>
    Private Sub DeleteAllLineworkInView(ByVal CurrentView As View)
        Dim collector0 As New FilteredElementCollector(MyDoc, CurrentView.Id)
        For Each ElementID As ElementId In collector0.OfClass(GetType(TextNote)).ToElementIds()
            MyDoc.Delete(ElementID)
        Next

        Dim collector As New FilteredElementCollector(MyDoc, CurrentView.Id)
        For Each ElementID As ElementId In collector.OfClass(GetType(CurveElement)).ToElementIds()
            MyDoc.Delete(ElementID)
        Next

        'Delete All Detail Items (including Fill Regions) in the view
        Dim collector2 As New FilteredElementCollector(MyDoc, CurrentView.Id)
        Dim FilledRegionIDs As ICollection(Of ElementId) _
            = collector2.OfCategoryId(MyDoc.Settings.Categories(BuiltInCategory.OST_DetailComponents).Id).ToElementIds()
        For Each ElementID As ElementId In FilledRegionIDs
            MyDoc.Delete(ElementID)
        Next
    End Sub

    Private Sub SelectFileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectFileButton.Click
        Dim InputFileName As String = ""
        Try
            ' Only checks that the document is reachable; a failure here aborts before the dialog
            ' opens.
            If MyDoc.IsWorkshared Then
                If MyDoc.GetWorksharingCentralModelPath IsNot Nothing Then
                    InputFileName = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
                End If
            End If
        Catch ex As Exception
            MsgBox("Unable to access current document.  Please close the tool and try again." & vbCrLf & vbCrLf & _
                "Error thrown: " & ex.Message, vbOKOnly, "Revit Document Not Accessible")
            Exit Sub
        End Try

        ' Revit's own file dialog is used, so the choice comes back as a ModelPath and is
        ' converted to a plain path.
        Dim mFileOpenDialog As New FileOpenDialog("Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*")
        Dim mDialogResult As ItemSelectionDialogResult = mFileOpenDialog.Show()
        If mDialogResult = ItemSelectionDialogResult.Confirmed Then
            Dim SelectedFileName As String = ""
            Try
                SelectedFileName = ModelPathUtils.ConvertModelPathToUserVisiblePath(mFileOpenDialog.GetSelectedModelPath())

                ' Setting the text raises TextChanged, which loads the workbook before the view
                ' name below is filled in.
                ExcelFileNameTextBox.Text = SelectedFileName
                Dim FI As New System.IO.FileInfo(ExcelFileNameTextBox.Text)
                Dim FileNameString As String = FI.Name
                ' LastIndexOfAny treats the string as a character array. A name with no dot
                ' returns -1, so Substring throws and the outer handler reports the file as not
                ' loadable.
                Dim DotLocation As Integer = FileNameString.LastIndexOfAny(".")
                Dim ModifiedFileNameString As String = FileNameString.Substring(0, DotLocation)
                Try
                    If ListBox1.SelectedItem IsNot Nothing Then
                        ' View name is the file name without extension, an underscore, and the
                        ' selected list item minus its first character. For example, Budget.xlsx
                        ' with item "ABC" gives "Budget_BC".
                        RevitViewNameTextBox.Text = ModifiedFileNameString & "_" & Strings.Right(ListBox1.SelectedItem.ToString, (Len(ListBox1.SelectedItem.ToString) - 1))
                    Else
                        RevitViewNameTextBox.Text = ModifiedFileNameString
                    End If
                Catch ex As Exception
                End Try
                GroupBox1.Enabled = True

            Catch ex As Exception
                MsgBox("Cannot load File: " & SelectedFileName & vbCrLf & "Error: " & ex.ToString)
            End Try
        End If
        ' Brings the form back to the front after the Revit dialog has taken focus.
        SetForegroundWindow(Me.Handle)
    End Sub

    Private Sub ExcelFileNameTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ExcelFileNameTextBox.TextChanged
        GroupBox1.Enabled = True

        'Revit 2018:  ADD %UserProfile% Environmental Variable for location of selected file, since this is
        '   what the Autodesk filepath dialog seems to default to (e.g. - the user's Desktop folder), instead of
        '   the Revit specific Central File Location.  Replace "%UserProfile%" with the appropriate folder location
        Dim ModifiedFileLocation As String = ExcelFileNameTextBox.Text
        ' StartsWith and Replace are case-sensitive, so only the exact token is expanded.
        ' Assigning the expanded text raises TextChanged again, and that nested call does the
        ' refresh; exiting here keeps the workbook from loading twice.
        If ModifiedFileLocation.StartsWith("%UserProfile%") Then
            Dim userProfilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
            ModifiedFileLocation = ModifiedFileLocation.Replace("%UserProfile%", userProfilePath)
            ExcelFileNameTextBox.Text = ModifiedFileLocation
            Exit Sub
        End If

        SetForegroundWindow(Me.Handle)
        Try
            ' Any failure while reading the workbook is shown to the user rather than propagated.
            Me.RefreshExcelFile()

        Catch ex As Exception
            MsgBox(ex.Message, vbOKOnly, "Check Excel installation.  Error reading Excel Information.")
        End Try
        ' Lets pending window messages run before the form is raised again.
        Application.DoEvents()
        SetForegroundWindow(Me.Handle)
    End Sub
    Private Sub ExcelFileNameTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ExcelFileNameTextBox.KeyDown
        If e.Control AndAlso e.KeyCode = System.Windows.Forms.Keys.A Then
            ' Suppressing the key press keeps Ctrl+A from also reaching the text box as a
            ' keystroke after the selection is made.
            e.SuppressKeyPress = True
            ExcelFileNameTextBox.SelectAll()
        End If
    End Sub

    'Functions specially designed to close Excel
    Private Sub CloseExcelWithoutSave()
        ' Every failure is swallowed, and an exception from Close skips the Quit, the release and
        ' the process cleanup below.
        Try
            mExcelWorkbook.Close(False)
            ' Quits Excel only when no other workbook remains open in that instance.
            If mExcelApplication.Workbooks.Count = 0 Then
                mExcelApplication.Quit()
            End If
            ReleaseExcel()

            'This kills the Excel processes that were not running on startup, so that the next time this function is run,
            '  the new Excel instance will not hang.
            Dim ExcelProcesses() As Process = System.Diagnostics.Process.GetProcessesByName("Excel")
            For Each ExcelProcess As Process In ExcelProcesses
                If ExcelProcessIDsOnStartup.Contains(ExcelProcess.Id) Then
                    Continue For
                Else
                    Try
                        GC.Collect()
                    Catch ex As Exception
                        Dim tempstring As String = ex.Message
                    End Try
                    ExcelProcess.Kill()
                End If
            Next

        Catch ex As Exception
            Dim tempstring As String = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Releases and clears the workbook, worksheet and application fields in that order; each is
    ''' guarded so fields that are already Nothing are skipped.
    ''' </summary>
    Private Sub ReleaseExcel()
        If Not mExcelWorkbook Is Nothing Then
            ' Only a COM object can be released (the Excel stand-in's objects are managed).
            If System.Runtime.InteropServices.Marshal.IsComObject(mExcelWorkbook) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(mExcelWorkbook)
            mExcelWorkbook = Nothing
        End If

        If Not mExcelWorksheet Is Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(mExcelWorksheet) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(mExcelWorksheet)
            mExcelWorksheet = Nothing
        End If

        If Not mExcelApplication Is Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(mExcelApplication) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(mExcelApplication)
            mExcelApplication = Nothing
        End If

        ' The first collect and wait finalises the released runtime callable wrappers. The second
        ' pass collects whatever those finalizers freed.
        GC.Collect()  ' force final cleanup!
        GC.WaitForPendingFinalizers()
        GC.Collect()  ' force final cleanup!
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Reports whether the file cannot be opened for exclusive reading. FileNotFoundException
    ''' derives from IOException, so a missing file also returns True. Other exceptions, such as
    ''' UnauthorizedAccessException, propagate to the caller.
    ''' </summary>
    Protected Overridable Function IsFileLocked(ByVal file As System.IO.FileInfo) As Boolean

        Dim stream As System.IO.FileStream = Nothing

        Try
            ' FileShare.None fails if any other process holds the file open, which is what marks
            ' it as locked.
            stream = file.Open(IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
        Catch ex As System.IO.IOException
            Return True
        Finally
            ' The Finally block closes the probe stream on every path, so the check itself never
            ' leaves the file locked.
            If stream IsNot Nothing Then stream.Close()
        End Try

        Return False
    End Function

End Class
