' Exposes StatusCommand as a read-write string on the form, with StatusCommandVariable as its only
' storage.
Partial Public Class ProjectSetup
    Inherits Form
#Region "TabPage MiscIgnore"
#Region "TabPage View"
#Region "GroupBox ViewForm"
#End Region 'GroupBox ViewForm
#Region "GroupBox ManageViews"
#End Region 'GroupBox ManageViews
#Region "Properties"
    Public Property StatusCommand As String
        Get
            Return StatusCommandVariable
        End Get
        Set(value As String)
            ' No check or conversion happens here, so any value, including Nothing or an empty
            ' string, is stored and returned unchanged.
            StatusCommandVariable = value
        End Set
    End Property
#End Region 'Properties

#End Region 'TabPage View
#End Region 'TabPage MiscIgnore
End Class
