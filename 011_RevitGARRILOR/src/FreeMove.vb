' Moves the selected elements in plan by the offset between two snapped points the user picks, all
' within one transaction. Execute gathers the selection, starts the transaction, takes both picks,
' records each element's location point, then moves every element that is not a tag or a conduit.
' The recording loop and the move loop walk the same element set with a shared index i, so each
' element is compared with its own starting location. Cancelling either pick rolls the transaction
' back and still returns Succeeded.
Imports System
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.Attributes


<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class FreeMove
    Implements IExternalCommand

    Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

    Private Declare Auto Function SetProcessWorkingSetSize Lib "kernel32.dll" _
    (ByVal procHandle As IntPtr,
    ByVal min As Int32, ByVal max As Int32) As Boolean


    Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim rvtApp As UIApplication = revit.Application
        Dim rvtUi As UIDocument = rvtApp.ActiveUIDocument 'also equals revit.Application.ActiveUIDocument
        Dim rvtDoc As Document = rvtApp.ActiveUIDocument.Document 'also equals revit.Application.ActiveUIDocument.Document
        ' The prompt appears only when the lower-cased user name and the machine name both equal
        ' fixed values. Answering Yes runs PowerSuite.Execute with the same arguments and returns
        ' before the selection is read.
        If Environment.UserName.ToLower = "devuser" And Environment.MachineName = "devtablet.example" Then

            Dim userChoice As DialogResult = MessageBox.Show("Access Granted.  Enter Alternate Universe?", "Hidden Door", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)


            If userChoice = DialogResult.Yes Then

                Dim PowerSweeper As PowerSuite = New PowerSuite
                PowerSweeper.Execute(revit, message, elements)
                Return Result.Succeeded
            End If
        End If


        Dim idarray As ICollection(Of ElementId) = rvtUi.Selection.GetElementIds

        Dim elementset As ElementSet = New ElementSet


        For Each id2 As ElementId In idarray
            elementset.Insert(rvtDoc.GetElement(id2))
        Next


        Dim Trans1 As Transaction = New Transaction(rvtDoc, "Dehost")

        ' This check runs before Start, so an empty selection returns without ever opening the
        ' transaction.
        If elementset.IsEmpty = True Then
            MsgBox("Select elements first.", 0 + 0, "Free Move")
            Return Result.Succeeded
        End If

        ' The transaction starts before the picks so every exit below can roll it back. A pick
        ' error other than a cancel also disposes the transaction and rethrows.
        Trans1.Start()


        Dim ObjSnapTypes As Autodesk.Revit.UI.Selection.ObjectSnapTypes
        ObjSnapTypes = Autodesk.Revit.UI.Selection.ObjectSnapTypes.Endpoints Or Autodesk.Revit.UI.Selection.ObjectSnapTypes.Midpoints Or Autodesk.Revit.UI.Selection.ObjectSnapTypes.Nearest Or Autodesk.Revit.UI.Selection.ObjectSnapTypes.WorkPlaneGrid Or Autodesk.Revit.UI.Selection.ObjectSnapTypes.Intersections Or Autodesk.Revit.UI.Selection.ObjectSnapTypes.Centers
        Dim MovePointStart As XYZ
        Try
            MovePointStart = rvtApp.ActiveUIDocument.Selection.PickPoint(ObjSnapTypes, "Click to enter move start point")

        Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
            Trans1.RollBack()
            MsgBox("User has canceled.", 0 + 0, "User Canceled")
            Return Result.Succeeded
        Catch ex As Exception
            Trans1.RollBack()
            Trans1.Dispose()
            Throw
        End Try

        Dim MovePointEnd As XYZ
        Try
            MovePointEnd = rvtApp.ActiveUIDocument.Selection.PickPoint(ObjSnapTypes, "Click to enter move end point")

        Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
            Trans1.RollBack()
            MsgBox("User has canceled.", 0 + 0, "User Canceled")
            Return Result.Succeeded
        Catch ex As Exception
            Trans1.RollBack()
            Trans1.Dispose()
            Throw
        End Try
        Dim FiElements As Element
        Dim ElevationArray() As XYZ
        Dim i As Integer = 0
        ' Elements with no LocationPoint, such as curve-based ones, are stored as the origin. The
        ' array grows by one slot per element, so ElevationArray(i) matches the i-th element of
        ' the set.
        ReDim Preserve ElevationArray(i)


        For Each FiElements In elementset

            Dim lp As LocationPoint = TryCast(FiElements.Location, LocationPoint)

            ReDim Preserve ElevationArray(i)

            If lp Is Nothing Then
                ElevationArray(i) = New XYZ(0, 0, 0)
            Else
                ElevationArray(i) = New XYZ(lp.Point.X, lp.Point.Y, lp.Point.Z)
            End If

            i += 1
        Next

        Dim ChangeFactor As XYZ

        i = 0

        For Each FiElements In elementset

            Dim tagfe As IndependentTag = TryCast(FiElements, IndependentTag)
            Dim WireItem As Wire = TryCast(FiElements, Wire)
            Dim ConduitItem As Conduit = TryCast(FiElements, Conduit)
            ' Tags and conduits stay where they are. The index i still advances for them below, so
            ' later elements stay aligned with their recorded locations.
            If tagfe Is Nothing And ConduitItem Is Nothing Then

                ' Z is fixed at 0, so only the plan offset is applied. For example, picks at
                ' (2,3,5) and (7,1,0) give a move of (5,-2,0).
                ChangeFactor = New XYZ(MovePointEnd.X - MovePointStart.X, MovePointEnd.Y - MovePointStart.Y, 0)


                ' The location is read again and compared with the recorded one below. A drift of
                ' more than 0.01 in X or Y can only come from moves made earlier in this loop, and
                ' that axis of the move is then set to 0. For example, an element already carried
                ' 5 in X keeps only its Y move.
                Dim lp As LocationPoint = TryCast(FiElements.Location, LocationPoint)
                Dim LpNew As XYZ

                If lp Is Nothing Then
                    LpNew = New XYZ(0, 0, 0)
                Else
                    LpNew = New XYZ(lp.Point.X, lp.Point.Y, lp.Point.Z)
                End If

                'is element location list same as what user selected?
                If Math.Abs(LpNew.X - ElevationArray(i).X) > 0.01 Then
                    ChangeFactor = New XYZ(0, ChangeFactor.Y, ChangeFactor.Z)
                End If

                If Math.Abs(LpNew.Y - ElevationArray(i).Y) > 0.01 Then
                    ChangeFactor = New XYZ(ChangeFactor.X, 0, ChangeFactor.Z)
                End If


                ' Wires are moved through their LocationCurve. Other elements go through
                ' MoveElement, and a failure there rolls back and rethrows.
                If WireItem Is Nothing Then


                    Try
                        ElementTransformUtils.MoveElement(rvtDoc, FiElements.Id, ChangeFactor)
                    Catch ex As Exception
                        Trans1.RollBack()
                        Trans1.Dispose()
                        Throw
                    End Try

                Else
                    Dim Wlocationitem As LocationCurve = TryCast(FiElements.Location, LocationCurve)

                    Wlocationitem.Move(ChangeFactor)
                End If


            Else
                'don't worry about tags
                'don't worry about conduit
            End If
            i += 1

        Next


        Trans1.Commit()

        Return Result.Succeeded
    End Function


End Class
