' Stand-in for the host API's ribbon classes (Autodesk.Revit.UI): tabs, panels, buttons, pull-downs,
' split buttons, stacked items, contextual help. Everything made is kept in lists that the host reads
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
        Public Property HelpTopicUrl As String
    End Class

    Public Enum RibbonItemType
        PushButton = 0
        PulldownButton = 1
        SplitButton = 2
        RadioButtonGroup = 3
        ComboBox = 4
        TextBox = 5
        ToggleButton = 6
    End Enum

    '---------------------------------------------------------------- data (what add-ins fill in)

    ''' <summary>What an item's data and the item share: tool tip, description and contextual help.</summary>
    Public MustInherit Class RibbonItemTips
        Public Property ToolTip As String
        Public Property LongDescription As String
        Public Property ToolTipImage As ImageSource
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
        Public Property AvailabilityClassName As String
    End Class

    Public Class PulldownButtonData
        Inherits ButtonData
        Public Sub New(name As String, text As String)
            MyBase.New(name, text)
        End Sub
    End Class

    Public Class SplitButtonData
        Inherits PulldownButtonData
        Public Sub New(name As String, text As String)
            MyBase.New(name, text)
        End Sub
    End Class

    '---------------------------------------------------------------- items (what the ribbon holds)

    Public MustInherit Class RibbonItem
        Inherits RibbonItemTips
        Friend Sub New(data As RibbonItemData, panel As RibbonPanel)
            Name = data.Name
            ToolTip = data.ToolTip
            LongDescription = data.LongDescription
            ToolTipImage = data.ToolTipImage
            Help = data.Help
            Me.Panel = panel
        End Sub
        Public ReadOnly Property Name As String
        Public Property ItemText As String
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public MustOverride ReadOnly Property ItemType As RibbonItemType
        ''' <summary>The panel the item (or its pull-down) sits in.</summary>
        Friend ReadOnly Panel As RibbonPanel
    End Class

    Public MustInherit Class RibbonButton
        Inherits RibbonItem
        Friend Sub New(data As ButtonData, panel As RibbonPanel)
            MyBase.New(data, panel)
            ItemText = data.Text
            Image = data.Image
            LargeImage = data.LargeImage
        End Sub
        Public Property Image As ImageSource
        Public Property LargeImage As ImageSource
    End Class

    Public Class PushButton
        Inherits RibbonButton
        Friend Sub New(data As PushButtonData, panel As RibbonPanel)
            MyBase.New(data, panel)
            AssemblyName = data.AssemblyName
            ClassName = data.ClassName
            AvailabilityClassName = data.AvailabilityClassName
        End Sub
        Public Property AssemblyName As String
        Public Property ClassName As String
        Public Property AvailabilityClassName As String
        Public Overrides ReadOnly Property ItemType As RibbonItemType
            Get
                Return RibbonItemType.PushButton
            End Get
        End Property
    End Class

    Public Class PulldownButton
        Inherits RibbonButton
        ''' <summary>The buttons of the drop-down; Nothing stands for a separator.</summary>
        Friend ReadOnly Entries As New List(Of PushButton)

        Friend Sub New(data As PulldownButtonData, panel As RibbonPanel)
            MyBase.New(data, panel)
        End Sub

        Public Overrides ReadOnly Property ItemType As RibbonItemType
            Get
                Return RibbonItemType.PulldownButton
            End Get
        End Property

        Public Function AddPushButton(buttonData As PushButtonData) As PushButton
            If Entries.Any(Function(e) e IsNot Nothing AndAlso e.Name = buttonData.Name) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("An item named """ & buttonData.Name & """ already exists.")
            Dim b As New PushButton(buttonData, Panel)
            Entries.Add(b)
            Return b
        End Function

        Public Sub AddSeparator()
            Entries.Add(Nothing)
        End Sub

        Public Function GetItems() As IList(Of PushButton)
            Return Entries.Where(Function(b) b IsNot Nothing).ToList()
        End Function
    End Class

    Public Class SplitButton
        Inherits PulldownButton
        Friend Sub New(data As SplitButtonData, panel As RibbonPanel)
            MyBase.New(data, panel)
        End Sub
        Public Overrides ReadOnly Property ItemType As RibbonItemType
            Get
                Return RibbonItemType.SplitButton
            End Get
        End Property
        Private mCurrent As PushButton
        Public Property CurrentButton As PushButton
            Get
                Return If(mCurrent, Entries.FirstOrDefault(Function(b) b IsNot Nothing))
            End Get
            Set(value As PushButton)
                mCurrent = value
            End Set
        End Property
        Public Property IsSynchronizedWithCurrentItem As Boolean = True
    End Class

    Public Class RibbonPanel
        Friend Sub New(name As String, tabName As String)
            Me.Name = name
            Me.TabName = tabName
        End Sub

        Public ReadOnly Property Name As String
        Public Property Title As String
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Friend ReadOnly TabName As String
        ''' <summary>The panel's rows in order: a RibbonItem, a List(Of RibbonItem) for stacked items, or Nothing for a separator.</summary>
        Friend ReadOnly Entries As New List(Of Object)
        ''' <summary>Index in Entries where the slide-out starts (-1: none).</summary>
        Friend SlideOutIndex As Integer = -1

        Private Function MakeItem(data As RibbonItemData) As RibbonItem
            If GetItems().Any(Function(i) i.Name = data.Name) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("An item named """ & data.Name & """ already exists in panel """ & Name & """.")
            If TypeOf data Is PushButtonData Then Return New PushButton(DirectCast(data, PushButtonData), Me)
            If TypeOf data Is SplitButtonData Then Return New SplitButton(DirectCast(data, SplitButtonData), Me)
            If TypeOf data Is PulldownButtonData Then Return New PulldownButton(DirectCast(data, PulldownButtonData), Me)
            Throw New Autodesk.Revit.Exceptions.ArgumentException("Unsupported item data " & data.GetType().Name & ".")
        End Function

        Public Function AddItem(itemData As RibbonItemData) As RibbonItem
            Dim item = MakeItem(itemData)
            Entries.Add(item)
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
            Entries.Add(stack)
            Return New List(Of RibbonItem)(stack)
        End Function

        Public Sub AddSeparator()
            Entries.Add(Nothing)
        End Sub

        Public Sub AddSlideOut()
            If SlideOutIndex >= 0 Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The panel already has a slide-out.")
            SlideOutIndex = Entries.Count
        End Sub

        ''' <summary>Every item of the panel, stacked ones included, in order (not the pull-downs' buttons).</summary>
        Public Function GetItems() As IList(Of RibbonItem)
            Dim items As New List(Of RibbonItem)
            For Each e In Entries
                If TypeOf e Is RibbonItem Then
                    items.Add(DirectCast(e, RibbonItem))
                ElseIf TypeOf e Is List(Of RibbonItem) Then
                    items.AddRange(DirectCast(e, List(Of RibbonItem)))
                End If
            Next
            Return items
        End Function
    End Class

End Namespace
