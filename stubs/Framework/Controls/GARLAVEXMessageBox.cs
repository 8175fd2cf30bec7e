// Stand-in for the maker's message box (LorlaVel.Controls.GARLAVEXMessageBox and its button, icon and
// default-button enums), which the repository does not hold: a modal dialog with the message, the
// chosen buttons and icon, and a details box holding the detail text and the exception, if any.
using System;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

namespace LorlaVel.Controls
{
    public enum GARLAVEXMessageBoxButtons
    {
        OK,
        OKCancel,
        AbortRetryIgnore,
        YesNoCancel,
        YesNo,
        RetryCancel
    }

    public enum GARLAVEXMessageBoxIcon
    {
        None,
        Information,
        Question,
        Exclamation,
        Warning,
        Error
    }

    public enum GARLAVEXMessageBoxDefaultButton
    {
        Button1,
        Button2,
        Button3
    }

    public class GARLAVEXMessageBox : Form
    {
        private readonly Label _message = new Label();
        private readonly TextBox _details = new TextBox();
        private readonly PictureBox _icon = new PictureBox();
        private readonly FlowLayoutPanel _buttons = new FlowLayoutPanel();

        public static DialogResult Show(string text, string caption, string details = null, Exception ex = null,
            GARLAVEXMessageBoxButtons buttons = GARLAVEXMessageBoxButtons.OK,
            GARLAVEXMessageBoxIcon icon = GARLAVEXMessageBoxIcon.None,
            GARLAVEXMessageBoxDefaultButton defaultButton = GARLAVEXMessageBoxDefaultButton.Button1)
        {
            return Show(null, text, caption, details, ex, buttons, icon, defaultButton);
        }

        public static DialogResult Show(IWin32Window owner, string text, string caption, string details = null, Exception ex = null,
            GARLAVEXMessageBoxButtons buttons = GARLAVEXMessageBoxButtons.OK,
            GARLAVEXMessageBoxIcon icon = GARLAVEXMessageBoxIcon.None,
            GARLAVEXMessageBoxDefaultButton defaultButton = GARLAVEXMessageBoxDefaultButton.Button1)
        {
            using (var box = new GARLAVEXMessageBox(text, caption, details, ex, buttons, icon, defaultButton))
                return box.ShowDialog(owner);
        }

        private GARLAVEXMessageBox(string text, string caption, string details, Exception ex,
            GARLAVEXMessageBoxButtons buttons, GARLAVEXMessageBoxIcon icon, GARLAVEXMessageBoxDefaultButton defaultButton)
        {
            Text = caption;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = false;
            MaximizeBox = false;
            ShowInTaskbar = false;
            ClientSize = new Size(420, 150);

            _icon.Location = new Point(12, 12);
            _icon.Size = new Size(32, 32);
            _icon.Image = IconFor(icon);
            _message.Location = new Point(56, 12);
            _message.Size = new Size(350, 60);
            _message.Text = text;
            Controls.Add(_icon);
            Controls.Add(_message);

            var fullDetails = new StringBuilder();
            if (!string.IsNullOrEmpty(details))
                fullDetails.AppendLine(details);
            if (ex != null)
                fullDetails.Append(ex);
            if (fullDetails.Length > 0)
            {
                _details.Multiline = true;
                _details.ReadOnly = true;
                _details.ScrollBars = ScrollBars.Vertical;
                _details.Location = new Point(12, 78);
                _details.Size = new Size(396, 100);
                _details.Text = fullDetails.ToString();
                Controls.Add(_details);
                ClientSize = new Size(420, 230);
            }

            _buttons.FlowDirection = FlowDirection.RightToLeft;
            _buttons.Dock = DockStyle.Bottom;
            _buttons.Height = 40;
            Controls.Add(_buttons);

            DialogResult[] results = ResultsFor(buttons);
            Button[] made = new Button[results.Length];
            for (int i = results.Length - 1; i >= 0; i--)
            {
                made[i] = new Button { Text = results[i].ToString(), DialogResult = results[i], Name = results[i] + "Button" };
                _buttons.Controls.Add(made[i]);
            }
            int defaultIndex = Math.Min((int)defaultButton, made.Length - 1);
            AcceptButton = made[defaultIndex];
            ActiveControl = made[defaultIndex];
            CancelButton = Array.Find(made, b => b.DialogResult == DialogResult.Cancel) ?? (made.Length == 1 ? made[0] : null);
        }

        private static DialogResult[] ResultsFor(GARLAVEXMessageBoxButtons buttons)
        {
            switch (buttons)
            {
                case GARLAVEXMessageBoxButtons.OKCancel: return new[] { DialogResult.OK, DialogResult.Cancel };
                case GARLAVEXMessageBoxButtons.AbortRetryIgnore: return new[] { DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore };
                case GARLAVEXMessageBoxButtons.YesNoCancel: return new[] { DialogResult.Yes, DialogResult.No, DialogResult.Cancel };
                case GARLAVEXMessageBoxButtons.YesNo: return new[] { DialogResult.Yes, DialogResult.No };
                case GARLAVEXMessageBoxButtons.RetryCancel: return new[] { DialogResult.Retry, DialogResult.Cancel };
                default: return new[] { DialogResult.OK };
            }
        }

        private static Image IconFor(GARLAVEXMessageBoxIcon icon)
        {
            switch (icon)
            {
                case GARLAVEXMessageBoxIcon.Information: return SystemIcons.Information.ToBitmap();
                case GARLAVEXMessageBoxIcon.Question: return SystemIcons.Question.ToBitmap();
                case GARLAVEXMessageBoxIcon.Exclamation:
                case GARLAVEXMessageBoxIcon.Warning: return SystemIcons.Warning.ToBitmap();
                case GARLAVEXMessageBoxIcon.Error: return SystemIcons.Error.ToBitmap();
                default: return null;
            }
        }
    }
}
