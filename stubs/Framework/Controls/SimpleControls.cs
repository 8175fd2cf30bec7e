// Stand-in for the maker's small controls (LorlaVel.Controls.Line3D, Line, NotesListBox, Page,
// PagePanel, CustomToolStrip, SidebarRenderer), which the repository does not hold: plain WinForms
// controls that do what their callers use them for.
using System.Drawing;
using System.Windows.Forms;

namespace LorlaVel.Controls
{
    /// <summary>An etched horizontal separator line.</summary>
    public class Line3D : Control
    {
        public Line3D()
        {
            SetStyle(ControlStyles.Selectable, false);
            TabStop = false;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            int y = Height / 2;
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, y, Width, y);
            e.Graphics.DrawLine(SystemPens.ControlLightLight, 0, y + 1, Width, y + 1);
        }
    }

    /// <summary>A flat separator line.</summary>
    public class Line : Control
    {
        public Line()
        {
            SetStyle(ControlStyles.Selectable, false);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            using (var pen = new Pen(ForeColor))
                e.Graphics.DrawLine(pen, 0, Height / 2, Width, Height / 2);
        }
    }

    /// <summary>A list of customer notes, newest first.</summary>
    public class NotesListBox : ListBox
    {
    }

    /// <summary>One page of a PagePanel.</summary>
    public class Page : Panel
    {
    }

    /// <summary>Shows one of the Page controls it holds, chosen by index.</summary>
    public class PagePanel : Panel
    {
        private int _selectedPage;

        public int SelectedPage
        {
            get { return _selectedPage; }
            set
            {
                _selectedPage = value;
                int index = 0;
                foreach (Control control in Controls)
                {
                    if (control is Page)
                    {
                        control.Visible = index == value;
                        if (index == value)
                            control.BringToFront();
                        index++;
                    }
                }
            }
        }
    }

    public class CustomToolStrip : ToolStrip
    {
    }

    /// <summary>Draws a tool strip as a side bar: plain background, highlighted checked buttons.</summary>
    public class SidebarRenderer : ToolStripProfessionalRenderer
    {
        protected override void OnRenderToolStripBorder(ToolStripRenderEventArgs e)
        {
        }
    }
}
