// Stand-in for the maker's cross-thread control helpers (LorlaVel.VSFramework.ControlDelegates and
// ListBoxDelegates), which the repository does not hold: each call runs on the control's UI thread.
using System;
using System.Windows.Forms;

namespace LorlaVel.VSFramework
{
    public class ControlDelegates
    {
        public void SetText(Control control, object text)
        {
            OnUiThread(control, () => control.Text = text == null ? "" : text.ToString());
        }

        internal static void OnUiThread(Control control, Action action)
        {
            if (control.InvokeRequired)
                control.Invoke(action);
            else
                action();
        }
    }

    public class ListBoxDelegates
    {
        public void AddItem(ListBox listBox, object item)
        {
            ControlDelegates.OnUiThread(listBox, () => listBox.Items.Add(item));
        }

        public void BeginUpdate(ListBox listBox)
        {
            ControlDelegates.OnUiThread(listBox, listBox.BeginUpdate);
        }

        public void EndUpdate(ListBox listBox)
        {
            ControlDelegates.OnUiThread(listBox, listBox.EndUpdate);
        }

        public void Clear(ListBox listBox)
        {
            ControlDelegates.OnUiThread(listBox, listBox.Items.Clear);
        }

        public void ClearSelected(ListBox listBox)
        {
            ControlDelegates.OnUiThread(listBox, listBox.ClearSelected);
        }
    }
}
