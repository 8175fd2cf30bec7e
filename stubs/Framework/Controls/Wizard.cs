// Stand-in for the maker's wizard control (LorlaVel.Controls.Wizard, WizardPage, WizardPageStyle and
// the EnterPage/LeavePage events), which the repository does not hold: a plain WinForms control that
// shows one page at a time under a title band, with Back, Next (Finish on the last or a Finish-style
// page) and Cancel buttons.
using System;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Windows.Forms;

namespace LorlaVel.Controls
{
    public enum WizardPageStyle
    {
        Standard,
        Welcome,
        Finish,
        Custom
    }

    public class EnterPageEventArgs : EventArgs
    {
        public EnterPageEventArgs(int newIndex)
        {
            NewIndex = newIndex;
        }

        public int NewIndex { get; private set; }
    }

    public class LeavePageEventArgs : EventArgs
    {
        public LeavePageEventArgs(int currentIndex, int newIndex)
        {
            CurrentIndex = currentIndex;
            NewIndex = newIndex;
        }

        public bool Cancel { get; set; }
        public int CurrentIndex { get; private set; }
        public int NewIndex { get; set; }
    }

    public class WizardPage : Panel
    {
        public string Title { get; set; }
        public string Description { get; set; }
        public WizardPageStyle Style { get; set; }
    }

    public class WizardPageCollection : Collection<WizardPage>
    {
        public void AddRange(WizardPage[] pages)
        {
            foreach (WizardPage page in pages)
                Add(page);
        }
    }

    public class Wizard : UserControl
    {
        public delegate void EnterPageEventHandler(object sender, EnterPageEventArgs e);
        public delegate void LeavePageEventHandler(object sender, LeavePageEventArgs e);

        public event EnterPageEventHandler EnterPage;
        public event LeavePageEventHandler LeavePage;
        public event EventHandler Finish;

        private readonly Panel _header = new Panel { Dock = DockStyle.Top, Height = 64, BackColor = SystemColors.Window };
        private readonly Label _title = new Label { Location = new Point(12, 8), AutoSize = true, Font = new Font(SystemFonts.DefaultFont, FontStyle.Bold) };
        private readonly Label _description = new Label { Location = new Point(24, 30), Size = new Size(460, 30) };
        private readonly Panel _buttons = new Panel { Dock = DockStyle.Bottom, Height = 44 };
        private readonly Button _back = new Button { Text = "< &Back", Size = new Size(75, 23), Anchor = AnchorStyles.Top | AnchorStyles.Right };
        private readonly Button _next = new Button { Text = "&Next >", Size = new Size(75, 23), Anchor = AnchorStyles.Top | AnchorStyles.Right };
        private readonly Button _cancel = new Button { Text = "Cancel", Size = new Size(75, 23), Anchor = AnchorStyles.Top | AnchorStyles.Right };
        private WizardPage _selected;

        public Wizard()
        {
            Pages = new WizardPageCollection();
            _header.Controls.Add(_title);
            _header.Controls.Add(_description);
            _buttons.Controls.Add(_back);
            _buttons.Controls.Add(_next);
            _buttons.Controls.Add(_cancel);
            _buttons.Resize += (s, e) => LayoutButtons();
            Controls.Add(_buttons);
            Controls.Add(_header);
            _back.Click += (s, e) => Back();
            _next.Click += (s, e) => Next();
            _cancel.Click += (s, e) =>
            {
                Form form = FindForm();
                if (form != null)
                {
                    form.DialogResult = DialogResult.Cancel;
                    form.Close();
                }
            };
        }

        public WizardPageCollection Pages { get; private set; }

        /// <summary>The wizard keeps the size the designer gives it: sizing to its contents would leave the pages no room.</summary>
        public override bool AutoSize
        {
            get { return false; }
            set { }
        }

        public Image WelcomeImage { get; set; }

        public Font WelcomeTitleFont { get; set; }

        public bool BackEnabled
        {
            get { return _back.Enabled; }
            set { _back.Enabled = value; }
        }

        public bool NextEnabled
        {
            get { return _next.Enabled; }
            set { _next.Enabled = value; }
        }

        /// <summary>The Next button's text until another page is shown.</summary>
        public string NextText
        {
            get { return _next.Text; }
            set { _next.Text = value; }
        }

        public WizardPage SelectedPage
        {
            get { return _selected; }
            set { ShowPage(value); }
        }

        /// <summary>Moves forward as the Next button does; on the last or a Finish page it finishes.</summary>
        public void Next()
        {
            int current = _selected == null ? -1 : Pages.IndexOf(_selected);
            if (_selected != null && (_selected.Style == WizardPageStyle.Finish || current == Pages.Count - 1))
            {
                Finish?.Invoke(this, EventArgs.Empty);
                return;
            }
            MoveTo(current, current + 1);
        }

        public void Back()
        {
            int current = _selected == null ? 0 : Pages.IndexOf(_selected);
            if (current > 0)
                MoveTo(current, current - 1);
        }

        private void MoveTo(int current, int target)
        {
            if (current >= 0)
            {
                var leave = new LeavePageEventArgs(current, target);
                LeavePage?.Invoke(this, leave);
                if (leave.Cancel)
                    return;
                target = leave.NewIndex;
            }
            if (target < 0 || target >= Pages.Count)
                return;
            ShowPage(Pages[target]);
        }

        private void ShowPage(WizardPage page)
        {
            if (page == null)
                return;
            foreach (WizardPage p in Pages)
                p.Visible = p == page;
            if (!Controls.Contains(page))
                Controls.Add(page);
            page.Dock = DockStyle.Fill;
            page.BringToFront();
            _selected = page;
            _title.Text = page.Title;
            _description.Text = page.Description;
            _next.Text = page.Style == WizardPageStyle.Finish || Pages.IndexOf(page) == Pages.Count - 1
                ? "&Finish"
                : "&Next >";
            EnterPage?.Invoke(this, new EnterPageEventArgs(Pages.IndexOf(page)));
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            if (_selected == null && Pages.Count > 0)
                ShowPage(Pages[0]);
            LayoutButtons();
        }

        private void LayoutButtons()
        {
            int right = _buttons.ClientSize.Width - 10;
            _cancel.Location = new Point(right - 75, 10);
            _next.Location = new Point(right - 160, 10);
            _back.Location = new Point(right - 240, 10);
        }
    }
}
