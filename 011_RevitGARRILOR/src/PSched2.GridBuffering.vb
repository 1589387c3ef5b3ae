' Switches both parameter grids into a static mode for bulk updates and back to normal
' auto-sizing. The static mode suspends layout, stops column auto-sizing and turns on double
' buffering. The dynamic mode resumes layout and restores AllCells sizing, so the two calls are
' meant to bracket an update.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Reflection
Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    Private Sub SetDataGridViewBuffer(MyDataGridView As DataGridView)
        Dim t As Type = MyDataGridView.GetType()
        ' DoubleBuffered is protected on Control, so reflection with non-public instance flags is
        ' needed to set it from outside the grid.
        Dim pi As PropertyInfo = t.GetProperty("DoubleBuffered", BindingFlags.Instance Or BindingFlags.NonPublic)
        pi.SetValue(MyDataGridView, True, Nothing)
    End Sub

    Private Sub SetDataGridViewstoStaticTemprorarily()
        SelectedParamsDataGrid.SuspendLayout()
        ' With auto-sizing off, column widths are not recomputed for every row change during the
        ' update.
        SelectedParamsDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(SelectedParamsDataGrid)

        ProjectReviewParamenterDataGridView.SuspendLayout()
        ProjectReviewParamenterDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(ProjectReviewParamenterDataGridView)
    End Sub

    Private Sub SetDataGridViewsBackToDynamic()
        SelectedParamsDataGrid.ResumeLayout()
        ' AllCells is restored after layout resumes, so columns resize once to fit the final
        ' content.
        SelectedParamsDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        ProjectReviewParamenterDataGridView.ResumeLayout()
        ProjectReviewParamenterDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

    End Sub

End Class
