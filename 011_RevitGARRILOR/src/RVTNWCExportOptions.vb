''' <summary>
''' Every member is an auto-implemented String property with no validation or defaults, so each
''' starts as Nothing.
''' </summary>
Public Class RVTNWCExportOptions
    ''' <summary>
    ''' Even settings that read like switches are stored as text, so whatever reads them must parse
    ''' the values itself.
    ''' </summary>
    Public Property ExportCurrentModel As String
    Public Property ListOfLinksToExport As String
    Public Property RVTDetached As String
    Public Property RemoveAllCAD As String
    Public Property PutLinksInSubfolder As String
    Public Property SubfolderName As String
    Public Property NWCExport As String
    Public Property SharedCoordinates As String
    Public Property WholeProject As String
    Public Property DivideIntoLevels As String
    Public Property SelectedViewNames As String
    Public Property NWCConvertLinkedRevitFiles As String
    Public Property SaveLocation As String
End Class
