using System;
using System.Windows.Forms;
using Autodesk.Revit.UI;

namespace Revit.GARRILOR
{
    /// <summary>
    /// Modeless notice shown when a model opens whose DraftXL list names an Excel file that is
    /// missing or newer than recorded. The caller places it; its button raises the ribbon's
    /// ShouldOpenDraftXL event and closes the notice.
    /// </summary>
    public class ModelessDraftXLNotice : Form
    {
        private GARRILORRibbon MyRibbon;
        private UIApplication MyUIApp;
        private Label NoticeLabel = new Label();
        private Button OpenButton = new Button();

        public ModelessDraftXLNotice(GARRILORRibbon Ribbon, UIApplication UIApp)
        {
            MyRibbon = Ribbon;
            MyUIApp = UIApp;

            Text = "DraftXL";
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            StartPosition = FormStartPosition.Manual;
            ShowInTaskbar = false;
            ClientSize = new System.Drawing.Size(320, 100);

            NoticeLabel.Text = "Excel files linked to this model by DraftXL have changed or are missing.";
            NoticeLabel.SetBounds(12, 12, 296, 40);

            OpenButton.Text = "Open DraftXL";
            OpenButton.SetBounds(168, 60, 140, 28);
            OpenButton.Click += OpenButton_Click;

            Controls.Add(NoticeLabel);
            Controls.Add(OpenButton);
        }

        private void OpenButton_Click(object sender, EventArgs e)
        {
            MyRibbon.ShouldOpenDraftXL.Raise();
            Close();
        }
    }
}
