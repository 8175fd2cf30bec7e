// Stand-in for the maker's small controls (LorlaVel.Controls.Line3D, Line, NotesListBox, Page,
// PagePanel, CustomToolStrip, SidebarRenderer), which the repository does not hold: plain WinForms
// controls that do what their callers use them for.
using System.Collections.Generic;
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

    /// <summary>Shows one of the Page controls it holds, chosen by the order they were added in.</summary>
    public class PagePanel : Panel
    {
        private readonly List<Page> _pages = new List<Page>();
        private int _selectedPage;

        public int SelectedPage
        {
            get { return _selectedPage; }
            set
            {
                _selectedPage = value;
                for (int i = 0; i < _pages.Count; i++)
                    _pages[i].Visible = i == value;
            }
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            var page = e.Control as Page;
            if (page != null && !_pages.Contains(page))
            {
                _pages.Add(page);
                page.Visible = _pages.Count - 1 == _selectedPage;
            }
        }

        protected override void OnControlRemoved(ControlEventArgs e)
        {
            base.OnControlRemoved(e);
            var page = e.Control as Page;
            if (page != null)
                _pages.Remove(page);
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
