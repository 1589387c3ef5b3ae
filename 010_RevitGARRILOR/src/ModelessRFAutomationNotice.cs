using System;
using System.Windows.Forms;
using Autodesk.Revit.UI;

namespace Revit.GARRILOR
{
    /// <summary>
    /// Modeless notice shown at start-up when the RF Automation task list holds a task for this
    /// Revit version. The caller places it; its button raises the ribbon's ShouldStartRFAutomation
    /// event and closes the notice.
    /// </summary>
    public class ModelessRFAutomationNotice : Form
    {
        private GARRILORRibbon MyRibbon;
        private UIApplication MyUIApp;
        private Label NoticeLabel = new Label();
        private Button StartButton = new Button();

        public ModelessRFAutomationNotice(GARRILORRibbon Ribbon, UIApplication UIApp)
        {
            MyRibbon = Ribbon;
            MyUIApp = UIApp;

            Text = "RF Automation";
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            StartPosition = FormStartPosition.Manual;
            ShowInTaskbar = false;
            ClientSize = new System.Drawing.Size(320, 100);

            NoticeLabel.Text = "RF Automation has tasks scheduled for this version of Revit.";
            NoticeLabel.SetBounds(12, 12, 296, 40);

            StartButton.Text = "Start RF Automation";
            StartButton.SetBounds(168, 60, 140, 28);
            StartButton.Click += StartButton_Click;

            Controls.Add(NoticeLabel);
            Controls.Add(StartButton);
        }

        private void StartButton_Click(object sender, EventArgs e)
        {
            MyRibbon.ShouldStartRFAutomation.Raise();
            Close();
        }
    }
}
