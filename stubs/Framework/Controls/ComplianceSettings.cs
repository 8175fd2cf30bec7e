// Stand-in for the maker's compliance-level dialog (LorlaVel.Controls.ComplianceSettings), which the
// repository does not hold: the user picks an order's compliance level, but none above the security
// level the caller allows.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace LorlaVel.Controls
{
    public class ComplianceSettings : Form
    {
        private readonly NumericUpDown _level = new NumericUpDown { Location = new Point(150, 16), Width = 80, Minimum = 0 };
        private readonly Button _ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(70, 56), Name = "OkButton" };
        private readonly Button _cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(155, 56), Name = "CancelButton" };

        public ComplianceSettings()
        {
            Text = "Compliance Level";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = false;
            MaximizeBox = false;
            ShowInTaskbar = false;
            ClientSize = new Size(245, 92);
            Controls.Add(new Label { Text = "Compliance level:", Location = new Point(12, 18), AutoSize = true });
            Controls.Add(_level);
            Controls.Add(_ok);
            Controls.Add(_cancel);
            AcceptButton = _ok;
            CancelButton = _cancel;
            SecurityLevel = 0;
        }

        /// <summary>The order's compliance level.</summary>
        public int Level
        {
            get { return (int)_level.Value; }
            set { _level.Value = Math.Max(_level.Minimum, Math.Min(_level.Maximum, value)); }
        }

        /// <summary>The highest level this user may set.</summary>
        public int SecurityLevel
        {
            get { return (int)_level.Maximum; }
            set { _level.Maximum = Math.Max(value, Level); }
        }
    }
}
