' Stand-in for the host program's main window: the ribbon the add-ins made (tabs as tab pages, panels as
' group boxes, push buttons, pull-downs as drop-down menus, stacked items), a File menu (open, save,
' close a model file), an External Tools menu with the manifests' commands, and the active model's
' elements (selecting rows selects the elements). Idling is raised from a timer.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class MainForm
    Inherits Form

    Private ReadOnly mSession As HostSession
    Private ReadOnly mMenu As New MenuStrip()
    Private ReadOnly mToolsMenu As New ToolStripMenuItem("External Tools")
    Private ReadOnly mRibbon As New TabControl() With {.Dock = DockStyle.Top, .Height = 175}
    Private ReadOnly mElements As New ListView() With {.Dock = DockStyle.Fill, .View = System.Windows.Forms.View.Details, .FullRowSelect = True, .HideSelection = False}
    Private ReadOnly mStatus As New StatusStrip()
    Private ReadOnly mStatusText As New ToolStripStatusLabel("No model open")
    Private ReadOnly mTips As New ToolTip()
    Private WithEvents mIdleTimer As New Timer() With {.Interval = 500}
    Private mFilling As Boolean

    Public Sub New(session As HostSession)
        mSession = session
        Text = "Revit 2025"
        Size = New Size(1200, 700)
        StartPosition = FormStartPosition.CenterScreen

        Dim fileMenu As New ToolStripMenuItem("File")
        fileMenu.DropDownItems.Add("Open model...", Nothing, AddressOf OpenModel)
        fileMenu.DropDownItems.Add("Save", Nothing, AddressOf SaveModel)
        fileMenu.DropDownItems.Add("Close", Nothing, AddressOf CloseModel)
        fileMenu.DropDownItems.Add(New ToolStripSeparator())
        fileMenu.DropDownItems.Add("Exit", Nothing, Sub() Close())
        mMenu.Items.Add(fileMenu)
        mMenu.Items.Add(mToolsMenu)

        For Each c In {"Id", "Class", "Category", "Name", "Level", "Location"}
            mElements.Columns.Add(c, If(c = "Id", 60, 160))
        Next
        AddHandler mElements.SelectedIndexChanged, AddressOf ElementsSelected
        mStatus.Items.Add(mStatusText)

        Controls.Add(mElements)
        Controls.Add(mRibbon)
        Controls.Add(mMenu)
        Controls.Add(mStatus)
        MainMenuStrip = mMenu
        AddHandler session.Application.DocumentChanged, Sub(s, e) RefreshModel()
    End Sub

    ''' <summary>Draws the ribbon, the External Tools menu and the model again from the session.</summary>
    Public Sub RefreshAll()
        BuildRibbon()
        BuildToolsMenu()
        RefreshModel()
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        mIdleTimer.Start()
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        mIdleTimer.Stop()
        mSession.Shutdown()
        MyBase.OnFormClosing(e)
    End Sub

    ''' <summary>
    ''' Idling is raised on a 500 ms timer, stopped for the length of each tick so ticks never
    ''' overlap, unlike Revit, which raises it when it becomes idle.
    ''' </summary>
    Private Sub IdleTick(sender As Object, e As EventArgs) Handles mIdleTimer.Tick
        mIdleTimer.Stop()
        Try
            If mSession.RaiseIdling() > 0 Then RefreshModel()
        Catch ex As Exception
            ShowFailure("External event", ex)
        End Try
        mIdleTimer.Start()
    End Sub

    '---------------------------------------------------------------- ribbon

    Private Sub BuildRibbon()
        mRibbon.TabPages.Clear()
        For Each tabName In mSession.TabNames
            Dim page As New TabPage(tabName)
            Dim flow As New FlowLayoutPanel() With {.Dock = DockStyle.Fill, .WrapContents = True, .AutoScroll = True}
            For Each panel In mSession.GetPanels(tabName)
                flow.Controls.Add(MakePanel(panel))
            Next
            page.Controls.Add(flow)
            mRibbon.TabPages.Add(page)
        Next
        FitRibbon()
    End Sub

    ''' <summary>Makes the ribbon as tall as its widest page needs, panels wrapping to the window's width.</summary>
    Private Sub FitRibbon()
        Dim height = 60
        For Each page As TabPage In mRibbon.TabPages
            For Each flow As Control In page.Controls
                height = Math.Max(height, flow.GetPreferredSize(New Size(ClientSize.Width - 12, 0)).Height + 34)
            Next
        Next
        mRibbon.Height = height
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        If mRibbon IsNot Nothing Then FitRibbon()
    End Sub

    Private Function MakePanel(panel As RibbonPanel) As Control
        Dim box As New GroupBox() With {.Text = panel.Name}
        Dim row As New FlowLayoutPanel() With {.Location = New Point(4, 16), .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .WrapContents = False}
        For Each entry In panel.Rows
            If entry.Count = 1 Then
                row.Controls.Add(MakeButton(entry(0), False))
            Else
                Dim stack As New FlowLayoutPanel() With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True, .WrapContents = False}
                For Each item In entry
                    stack.Controls.Add(MakeButton(item, True))
                Next
                row.Controls.Add(stack)
            End If
        Next
        box.Controls.Add(row)
        Dim preferred = row.GetPreferredSize(System.Drawing.Size.Empty)
        box.Size = New Size(preferred.Width + 10, preferred.Height + 22)
        Return box
    End Function

    Private Shared Function Picture(source As System.Windows.Media.ImageSource) As Image
        Dim bs = TryCast(source, System.Windows.Media.Imaging.BitmapSource)
        Return If(bs Is Nothing, Nothing, bs.Bitmap)
    End Function

    Private Function MakeButton(item As RibbonItem, small As Boolean) As Control
        Dim rb = TryCast(item, RibbonButton)
        Dim text = If(item.ItemText, item.Name)
        Dim b As New Button() With {.Tag = item}
        If small Then
            b.Text = text.Replace(vbLf, " ")
            b.AutoSize = True
            b.Height = 30
            b.TextImageRelation = TextImageRelation.ImageBeforeText
            b.Image = If(rb Is Nothing, Nothing, Picture(rb.Image))
        Else
            b.Text = text.Replace(vbLf, Environment.NewLine)
            b.Size = New Size(78, 96)
            b.TextImageRelation = TextImageRelation.ImageAboveText
            b.Image = If(rb Is Nothing, Nothing, Picture(rb.LargeImage))
        End If
        Dim tip = item.ToolTip
        If Not String.IsNullOrEmpty(item.LongDescription) Then tip = tip & Environment.NewLine & Environment.NewLine & item.LongDescription
        If Not String.IsNullOrEmpty(tip) Then mTips.SetToolTip(b, tip)

        If TypeOf item Is PulldownButton Then
            b.Text &= " ▾"
            Dim menu As New ContextMenuStrip()
            For Each pb In DirectCast(item, PulldownButton).GetItems()
                menu.Items.Add(New ToolStripMenuItem(If(pb.ItemText, pb.Name).Replace(vbLf, " "), Picture(pb.Image), Sub() RunButton(pb)) With {.ToolTipText = pb.ToolTip})
            Next
            AddHandler b.Click, Sub() menu.Show(b, New Point(0, b.Height))
        ElseIf TypeOf item Is PushButton Then
            AddHandler b.Click, Sub() RunButton(DirectCast(item, PushButton))
        End If
        Return b
    End Function

    Private Sub RunButton(button As PushButton)
        RunAndReport(button.ItemText.Replace(vbLf, " "), Function() mSession.RunCommand(button.AssemblyName, button.ClassName))
    End Sub

    ''' <summary>Runs a command; a failure shows its message or exception, as the host's failure dialog does.</summary>
    Private Sub RunAndReport(title As String, run As Func(Of Result))
        Try
            Dim r = run()
            RefreshModel()
            mStatusText.Text = title & ": " & r.ToString()
            If r = Result.Failed AndAlso mSession.LastMessage <> "" Then MessageBox.Show(mSession.LastMessage, title, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            RefreshModel()
            ShowFailure(title, ex)
        End Try
    End Sub

    Private Sub ShowFailure(title As String, ex As Exception)
        Dim inner = ex
        While TypeOf inner Is Reflection.TargetInvocationException AndAlso inner.InnerException IsNot Nothing
            inner = inner.InnerException
        End While
        mStatusText.Text = title & ": failed"
        MessageBox.Show("External tool failure" & Environment.NewLine & Environment.NewLine & inner.ToString(), title, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub BuildToolsMenu()
        mToolsMenu.DropDownItems.Clear()
        For Each c In mSession.Commands
            Dim entry = c
            mToolsMenu.DropDownItems.Add(entry.DisplayText, Nothing, Sub() RunAndReport(entry.DisplayText, Function() mSession.RunCommand(entry.Assembly, entry.FullClassName)))
        Next
        If mToolsMenu.DropDownItems.Count = 0 Then mToolsMenu.DropDownItems.Add(New ToolStripMenuItem("(none)") With {.Enabled = False})
    End Sub

    '---------------------------------------------------------------- model

    Private Sub OpenModel(sender As Object, e As EventArgs)
        Using dlg As New OpenFileDialog() With {.Filter = "Model files (*.xml;*.rvt)|*.xml;*.rvt|All files|*.*"}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            OpenModel(dlg.FileName)
        End Using
    End Sub

    ''' <summary>Opens a model file through the session and shows it (File > Open, or the command line at start).</summary>
    Public Sub OpenModel(path As String)
        Try
            mSession.OpenDocument(path)
            mStatusText.Text = "Opened " & path
        Catch ex As Exception
            ShowFailure("Open model", ex)
        End Try
        RefreshModel()
    End Sub

    Private Sub SaveModel(sender As Object, e As EventArgs)
        If mSession.ActiveDocument Is Nothing Then Return
        Try
            mSession.SaveDocument()
            mStatusText.Text = "Saved " & mSession.ActiveDocument.PathName
        Catch ex As Exception
            ShowFailure("Save", ex)
        End Try
    End Sub

    Private Sub CloseModel(sender As Object, e As EventArgs)
        If mSession.ActiveDocument Is Nothing Then Return
        Try
            mSession.CloseDocument()
        Catch ex As Exception
            ShowFailure("Close", ex)
        End Try
        RefreshModel()
    End Sub

    Private Sub RefreshModel()
        Dim doc = mSession.ActiveDocument
        mFilling = True
        mElements.BeginUpdate()
        mElements.Items.Clear()
        If doc Is Nothing Then
            Text = "Revit 2025"
            mStatusText.Text = "No model open"
        Else
            Text = "Revit 2025 - " & doc.Title
            Dim selected = New UIDocument(doc).Selection.GetElementIds()
            For Each el In New FilteredElementCollector(doc).ToElements()
                Dim level = doc.GetElement(el.LevelId)
                Dim lp = TryCast(el.Location, LocationPoint)
                Dim li As New ListViewItem({el.Id.ToString(), el.GetType().Name, If(el.Category Is Nothing, "", el.Category.Name), el.Name, If(level Is Nothing, "", level.Name), If(lp Is Nothing, "", String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.###}, {1:0.###}, {2:0.###}", lp.Point.X, lp.Point.Y, lp.Point.Z))}) With {.Tag = el.Id}
                li.Selected = selected.Contains(el.Id)
                mElements.Items.Add(li)
            Next
        End If
        mElements.EndUpdate()
        mFilling = False
    End Sub

    Private Sub ElementsSelected(sender As Object, e As EventArgs)
        If mFilling OrElse mSession.ActiveDocument Is Nothing Then Return
        mSession.SelectElements(mElements.SelectedItems.Cast(Of ListViewItem)().Select(Function(i) DirectCast(i.Tag, ElementId)))
    End Sub
End Class
