' Stand-in for the host API's opening, saving and exporting of models (Autodesk.Revit.DB OpenOptions,
' SaveAsOptions, NavisworksExportOptions, Document.Export): an opened copy can be detached from its central
' model; a Navisworks export writes the model, in the host stand-in's own model format, to the .nwc file.
Imports Autodesk.Revit.DB

Namespace Autodesk.Revit.DB

    Public Enum DetachFromCentralOption
        DoNotDetach = 0
        DetachAndPreserveWorksets = 1
        DetachAndDiscardWorksets = 2
    End Enum

    Public Class OpenOptions
        Public Property DetachFromCentralOption As DetachFromCentralOption = DetachFromCentralOption.DoNotDetach
    End Class

    Public Class SaveAsOptions
        Public Property OverwriteExistingFile As Boolean
    End Class

    Public Enum NavisworksExportScope
        Model = 0
        View = 1
        SelectedElements = 2
    End Enum

    Public Enum NavisworksCoordinates
        Internal = 0
        [Shared] = 1
    End Enum

    Public Class NavisworksExportOptions
        Public Property ExportScope As NavisworksExportScope = NavisworksExportScope.Model
        Public Property ViewId As ElementId = ElementId.InvalidElementId
        Public Property Coordinates As NavisworksCoordinates = NavisworksCoordinates.Shared
        Public Property DivideFileIntoLevels As Boolean
        Public Property ExportLinks As Boolean
    End Class

    Partial Public Class Document
        ''' <summary>Saves the model to a new file; an existing file is replaced only when the options allow it.</summary>
        Public Sub SaveAs(filepath As String, options As SaveAsOptions)
            If IO.File.Exists(filepath) AndAlso Not options.OverwriteExistingFile Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The file already exists.")
            SaveAs(filepath)
        End Sub
        ''' <summary>Writes the model to folder\name (a Navisworks export: the stand-in's model format).</summary>
        Public Function Export(folder As String, name As String, options As NavisworksExportOptions) As Boolean
            If options.ExportScope = NavisworksExportScope.View AndAlso TypeOf GetElement(options.ViewId) IsNot View3D Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The view to export is not a 3D view.")
            ModelFile.Save(Me, IO.Path.Combine(folder, name))
            Return True
        End Function
    End Class

End Namespace

Namespace Autodesk.Revit.ApplicationServices

    Partial Public Class Application
        ''' <summary>Opens a model file; a detached copy is no longer tied to its central model.</summary>
        Public Function OpenDocumentFile(modelPath As ModelPath, openOptions As OpenOptions) As Document
            Dim doc = OpenDocumentFile(ModelPathUtils.ConvertModelPathToUserVisiblePath(modelPath))
            If openOptions.DetachFromCentralOption <> DetachFromCentralOption.DoNotDetach Then doc.CentralPath = Nothing
            Return doc
        End Function
    End Class

End Namespace
