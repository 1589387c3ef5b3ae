' Stand-in for the host API's ribbon classes (Autodesk.Revit.UI): tabs, panels, buttons, pull-downs,
' stacked items, contextual help. Everything made is kept in lists that the host reads
' to draw its ribbon.
Imports System.Windows.Media

Namespace Autodesk.Revit.UI

    ''' <summary>A tab of the ribbon (host side; add-ins name tabs by string).</summary>
    Friend Class RibbonTab
        Friend Sub New(name As String)
            Me.Name = name
        End Sub
        Friend ReadOnly Name As String
        Friend ReadOnly Panels As New List(Of RibbonPanel)
    End Class

    Public Enum ContextualHelpType
        None = 0
        ContextId = 1
        Url = 2
        ChmFile = 3
    End Enum

    Public Class ContextualHelp
        Public Sub New(helpType As ContextualHelpType, helpPath As String)
            Me.HelpType = helpType
            Me.HelpPath = helpPath
        End Sub
        Public Property HelpType As ContextualHelpType
        Public Property HelpPath As String
    End Class

    '---------------------------------------------------------------- data (what add-ins fill in)

    ''' <summary>What an item's data and the item share: tool tip, description and contextual help.</summary>
    Public MustInherit Class RibbonItemTips
        Public Property ToolTip As String
        Public Property LongDescription As String
        Friend Help As ContextualHelp
        Public Sub SetContextualHelp(contextualHelp As ContextualHelp)
            Help = contextualHelp
        End Sub
        Public Function GetContextualHelp() As ContextualHelp
            Return Help
        End Function
    End Class

    Public MustInherit Class RibbonItemData
        Inherits RibbonItemTips
        Protected Sub New(name As String)
            Me.Name = name
        End Sub
        Public Property Name As String
    End Class

    Public MustInherit Class ButtonData
        Inherits RibbonItemData
        Protected Sub New(name As String, text As String)
            MyBase.New(name)
            Me.Text = text
        End Sub
        Public Property Text As String
        Public Property Image As ImageSource
        Public Property LargeImage As ImageSource
    End Class

    Public Class PushButtonData
        Inherits ButtonData
        Public Sub New(name As String, text As String, assemblyName As String, className As String)
            MyBase.New(name, text)
            Me.AssemblyName = assemblyName
            Me.ClassName = className
        End Sub
        Public Property AssemblyName As String
        Public Property ClassName As String
    End Class

    Public Class PulldownButtonData
        Inherits ButtonData
        Public Sub New(name As String, text As String)
            MyBase.New(name, text)
        End Sub
    End Class

    '---------------------------------------------------------------- items (what the ribbon holds)

    Public MustInherit Class RibbonItem
        Inherits RibbonItemTips
        Friend Sub New(data As RibbonItemData)
            Name = data.Name
            ToolTip = data.ToolTip
            LongDescription = data.LongDescription
            Help = data.Help
        End Sub
        Public ReadOnly Property Name As String
        Public Property ItemText As String
    End Class

    Public MustInherit Class RibbonButton
        Inherits RibbonItem
        Friend Sub New(data As ButtonData)
            MyBase.New(data)
            ItemText = data.Text
            Image = data.Image
            LargeImage = data.LargeImage
        End Sub
        Public Property Image As ImageSource
        Public Property LargeImage As ImageSource
    End Class

    Public Class PushButton
        Inherits RibbonButton
        Friend Sub New(data As PushButtonData)
            MyBase.New(data)
            AssemblyName = data.AssemblyName
            ClassName = data.ClassName
        End Sub
        Public Property AssemblyName As String
        Public Property ClassName As String
    End Class

    Public Class PulldownButton
        Inherits RibbonButton
        Private ReadOnly mButtons As New List(Of PushButton)

        Friend Sub New(data As PulldownButtonData)
            MyBase.New(data)
        End Sub

        Public Function AddPushButton(buttonData As PushButtonData) As PushButton
            If mButtons.Any(Function(e) e.Name = buttonData.Name) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("An item named """ & buttonData.Name & """ already exists.")
            Dim b As New PushButton(buttonData)
            mButtons.Add(b)
            Return b
        End Function

        Public Function GetItems() As IList(Of PushButton)
            Return New List(Of PushButton)(mButtons)
        End Function
    End Class

    Public Class RibbonPanel
        Friend Sub New(name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String
        ''' <summary>The panel's rows in order: one item, or two or three stacked items.</summary>
        Friend ReadOnly Rows As New List(Of List(Of RibbonItem))

        Private Function MakeItem(data As RibbonItemData) As RibbonItem
            If GetItems().Any(Function(i) i.Name = data.Name) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("An item named """ & data.Name & """ already exists in panel """ & Name & """.")
            If TypeOf data Is PushButtonData Then Return New PushButton(DirectCast(data, PushButtonData))
            If TypeOf data Is PulldownButtonData Then Return New PulldownButton(DirectCast(data, PulldownButtonData))
            ' Only push-button and pull-down data are accepted here. The public
            ' RibbonPanel.AddItem also takes other item data, such as split buttons, combo boxes
            ' and text boxes, which this stub rejects with an ArgumentException.
            Throw New Autodesk.Revit.Exceptions.ArgumentException("Unsupported item data " & data.GetType().Name & ".")
        End Function

        Public Function AddItem(itemData As RibbonItemData) As RibbonItem
            Dim item = MakeItem(itemData)
            Rows.Add(New List(Of RibbonItem) From {item})
            Return item
        End Function

        Public Function AddStackedItems(item1 As RibbonItemData, item2 As RibbonItemData) As IList(Of RibbonItem)
            Return AddStack({item1, item2})
        End Function

        Public Function AddStackedItems(item1 As RibbonItemData, item2 As RibbonItemData, item3 As RibbonItemData) As IList(Of RibbonItem)
            Return AddStack({item1, item2, item3})
        End Function

        Private Function AddStack(data As RibbonItemData()) As IList(Of RibbonItem)
            Dim stack As New List(Of RibbonItem)
            For Each d In data
                stack.Add(MakeItem(d))
            Next
            Rows.Add(stack)
            Return New List(Of RibbonItem)(stack)
        End Function

        ''' <summary>Every item of the panel, stacked ones included, in order (not the pull-downs' buttons).</summary>
        Public Function GetItems() As IList(Of RibbonItem)
            Return Rows.SelectMany(Function(r) r).ToList()
        End Function
    End Class

End Namespace
