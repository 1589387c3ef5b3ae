using System;
using System.Windows.Forms;
using Autodesk.Revit.UI;

namespace Revit.GARRILOR
{
    /// <summary>
    /// A small modeless notice of the ribbon: a line of text and a button that raises the given
    /// external event and closes the notice. The caller places and shows it.
    /// </summary>
    public class ModelessRibbonNotice : Form
    {
        private ExternalEvent EventToRaise;
        private Label NoticeLabel = new Label();
        private Button ActionButton = new Button();

        public ModelessRibbonNotice(string Title, string Notice, string ButtonText, ExternalEvent ToRaise)
        {
            EventToRaise = ToRaise;

            Text = Title;
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            StartPosition = FormStartPosition.Manual;
            ShowInTaskbar = false;
            ClientSize = new System.Drawing.Size(320, 100);

            NoticeLabel.Text = Notice;
            NoticeLabel.SetBounds(12, 12, 296, 40);

            ActionButton.Text = ButtonText;
            ActionButton.SetBounds(168, 60, 140, 28);
            ActionButton.Click += ActionButton_Click;

            Controls.Add(NoticeLabel);
            Controls.Add(ActionButton);
        }

        private void ActionButton_Click(object sender, EventArgs e)
        {
            EventToRaise.Raise();
            Close();
        }
    }
}
