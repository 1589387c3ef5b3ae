' Provides a Revit external command that checks the user's Windows domain, or a marker in the
' message text, before opening the QuickClash options form with the command data. Also provides
' PrintClashSheets, which exports a list of sheets from a document into a single combined PDF. The
' export settings are fixed string values, so each branch that maps them onto PDFExportOptions
' always resolves the same way.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class QuickClash
    Implements IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        ' The domain test ignores case. Any domain containing GARNETRA passes, but TT passes
        ' only as the whole domain name.
        If Not (Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT") Then
            ' When the domain does not match, the command still goes ahead if the by-reference
            ' message already contains RFProjects. Otherwise the user sees the dialog and the
            ' function exits without opening the form.
            If Not message.Contains("RFProjects") Then
                TaskDialog.Show("Invalid Initialization", "Program was not initialized correctly." & "  Try re-installing the application." & "  Please contact support if you continue to receive this message.")
                Exit Function
            End If
        End If

        ' The form gets the whole command data so it can reach the application and active
        ' document. ShowDialog blocks until the form closes, and Succeeded is returned whatever
        ' the form did.
        Dim frmMyOptions As New QuickClashOptions(revit)
        frmMyOptions.ShowDialog()

        Return Result.Succeeded

    End Function

    ''' <summary>
    ''' SaveLocation is a full file path rather than a folder, because its directory and file name
    ''' are split apart below. Any exception is rethrown unchanged, so the caller must handle export
    ''' failures.
    ''' </summary>
    Public Sub PrintClashSheets(ByVal ListOfSheetIDsToPrint As List(Of ElementId), ByVal MyDoc As Document, ByVal SaveLocation As String)
        Dim SizeSelect As String = "UseSheetSize"
        Dim SizeFormat As String = "Zoom"
        Dim Zoom As String = "100"
        Dim PaperPlacementType As String = "Center" 'Center
        Dim OrientationSelector As String = "Auto"
        ' Left empty on purpose, so the raster quality chain below falls through to High.
        Dim RasterQuality As String = ""
        Dim PrintQuality As String = "Color"
        Dim PrintTechnique As String = "Raster"
        Dim ViewLinksinBlue As String = "1"
        Dim ExcludeReferencePlanes As String = "1"
        Dim ExcludeUnreferencedViewTags As String = "1"
        Dim MaskLines As String = "0"
        Dim ExcludeScopeBox As String = "1"
        Dim ExcludeCropMarkers As String = "1"
        Dim Halftone2ThinLine As String = "0"
        Dim ExportQuality As String = "DPI600"
        Dim CombineSheets As String = "0"
        Dim DPIExportQuality As String = "0"

        Try

            Dim FolderNameOnly As String

            ' FileInfo splits the path; for example, C:\Out\Clash.pdf gives the folder C:\Out and
            ' the name Clash.pdf.
            Dim SaveLocationFileInfo As New IO.FileInfo(SaveLocation)
            FolderNameOnly = SaveLocationFileInfo.Directory.FullName

            'Need to check if FolderNameOnly (file location) exists.  If it doesn't, create it.
            If FolderNameOnly <> "" Then
                ' CreateDirectory raises no error when the folder already exists, so it is called
                ' without checking first.
                My.Computer.FileSystem.CreateDirectory(FolderNameOnly)
                ' Makes sure the folder passed to Export ends with a separator.
                If Right(FolderNameOnly, 1) <> "\" Then
                    FolderNameOnly = FolderNameOnly & "\"
                End If
            End If

            Dim U As New PDFExportOptions
            U.StopOnError = False
            If PrintTechnique = "Raster" Then
                U.AlwaysUseRaster = True
            Else
                U.AlwaysUseRaster = False
            End If
            If PrintQuality = "Color" Then
                U.ColorDepth = Autodesk.Revit.DB.ColorDepthType.Color
            ElseIf PrintQuality = "Grayscale" Then
                U.ColorDepth = Autodesk.Revit.DB.ColorDepthType.GrayScale
            Else
                U.ColorDepth = Autodesk.Revit.DB.ColorDepthType.BlackLine
            End If

            U.ExportQuality = Autodesk.Revit.DB.PDFExportQualityType.DPI600
            U.FileName = SaveLocationFileInfo.Name
            'Get rid of .pdf extension and add later.
            If U.FileName.ToLower.EndsWith(".pdf") = True Then
                ' The check ignores case, so .PDF is stripped as well. For example, Clash.pdf has
                ' length 9, and Substring(0, 5) leaves Clash.
                U.FileName = U.FileName.Substring(0, U.FileName.Length - 4)
            End If
            If ExcludeCropMarkers = "0" Then
                U.HideCropBoundaries = False
            Else
                U.HideCropBoundaries = True
            End If
            If ExcludeReferencePlanes = "0" Then
                U.HideReferencePlane = False
            Else
                U.HideReferencePlane = True
            End If
            If ExcludeScopeBox = "0" Then
                U.HideScopeBoxes = False
            Else
                U.HideScopeBoxes = True
            End If
            If ExcludeUnreferencedViewTags = "0" Then
                U.HideUnreferencedViewTags = False
            Else
                U.HideUnreferencedViewTags = True
            End If
            If MaskLines = "1" Then
                U.MaskCoincidentLines = True
            Else
                U.MaskCoincidentLines = False
            End If
            U.OriginOffsetX = 0
            U.OriginOffsetY = 0
            U.PaperFormat = 0
            U.PaperOrientation = PageOrientationType.Auto
            U.PaperPlacement = Autodesk.Revit.DB.PaperPlacementType.Center

            If RasterQuality = "Low" Then
                U.RasterQuality = RasterQualityType.Low
            ElseIf RasterQuality = "Medium" Then
                U.RasterQuality = RasterQualityType.Medium
            ElseIf RasterQuality = "Presentation" Then
                U.RasterQuality = RasterQualityType.Presentation
            Else
                ' Reached for the empty RasterQuality value set above, so exports use High.
                U.RasterQuality = RasterQualityType.High 'Normal
            End If

            If Halftone2ThinLine = "1" Then
                U.ReplaceHalftoneWithThinLines = True
            Else
                U.ReplaceHalftoneWithThinLines = False
            End If

            If ViewLinksinBlue = "0" Then
                U.ViewLinksInBlue = False
            Else
                U.ViewLinksInBlue = True
            End If
            U.ZoomPercentage = 100
            U.ZoomType = ZoomType.Zoom
            ' Combine puts all listed sheets into one PDF named by FileName inside the folder,
            ' rather than one file per sheet.
            U.Combine = True

            MyDoc.Export(FolderNameOnly, ListOfSheetIDsToPrint, U)

        Catch ex As Exception
            ' Throw without a variable rethrows the same exception and keeps its original stack
            ' trace.
            Throw

        End Try



    End Sub


End Class
