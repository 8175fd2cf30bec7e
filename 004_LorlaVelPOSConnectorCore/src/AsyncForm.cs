/*
 * Provides a WinForms base form whose protected static delegates let code on any thread read or
 * change control, toolbar item, list box, up-down, checked list, grid and focus state. Each Impl
 * method first returns a fixed default (false, "", 0, -1 or null), or does nothing, when its
 * target is null, disposing or disposed. When the call comes from a thread other than the
 * control's creator, the Impl passes the matching static delegate to Control.Invoke, which runs
 * that same Impl again on the UI thread, where it reads or writes the property directly. Invoke
 * blocks the calling thread until the UI thread has run the delegate, and it returns the getter's
 * result boxed as object.
 */
using System.Windows.Forms;

namespace LorlaVel.POSConnector.Core {
  /// <summary>
  /// Derived forms call the static delegate fields, never the Impl methods, because the Impls are
  /// private. Because the fields are static, one set serves every form and works on any control
  /// passed in.
  /// </summary>
  public class AsyncForm : Form {

    /// <summary>
    /// Each Impl re-invokes through the field rather than calling itself directly, so the field's
    /// current value is what runs on the UI thread. Static initializers fill every field before any
    /// derived form can call one.
    /// </summary>
    protected static SetToolbarControlEnabledDelegate SetToolbarControlEnabled = new SetToolbarControlEnabledDelegate(SetToolbarControlEnabledImpl);
    protected static GetToolbarControlEnabledDelegate GetToolbarControlEnabled = new GetToolbarControlEnabledDelegate(GetToolbarControlEnabledImpl);
    protected static SetToolbarControlVisibleDelegate SetToolbarControlVisible = new SetToolbarControlVisibleDelegate(SetToolbarControlVisibleImpl);
    protected static GetToolbarControlVisibleDelegate GetToolbarControlVisible = new GetToolbarControlVisibleDelegate(GetToolbarControlVisibleImpl);
    protected static SetToolbarControlTextDelegate SetToolbarControlText = new SetToolbarControlTextDelegate(SetToolbarControlTextImpl);
    protected static GetToolbarControlTextDelegate GetToolbarControlText = new GetToolbarControlTextDelegate(GetToolbarControlTextImpl);
    /// <summary>
    /// ListBoxBeginUpdate and ListBoxEndUpdate bracket a batch of ListBoxAddItem calls so the list
    /// redraws once. From a worker thread, each of these calls is its own blocking Invoke, so
    /// adding 50 items costs 52 round trips to the UI thread.
    /// </summary>
    protected static ListBoxBeginUpdateDelegate ListBoxBeginUpdate = new ListBoxBeginUpdateDelegate(ListBoxBeginUpdateImpl);
    protected static ListBoxEndUpdateDelegate ListBoxEndUpdate = new ListBoxEndUpdateDelegate(ListBoxEndUpdateImpl);
    protected static ListBoxAddItemDelegate ListBoxAddItem = new ListBoxAddItemDelegate(ListBoxAddItemImpl);
    protected static ListBoxClearItemsDelegate ListBoxClearItems = new ListBoxClearItemsDelegate(ListBoxClearItemsImpl);
    protected static ListBoxSetIndexDelegate ListBoxSetIndex = new ListBoxSetIndexDelegate(ListBoxSetIndexImpl);
    protected static ListBoxSetItemDelegate ListBoxSetItem = new ListBoxSetItemDelegate(ListBoxSetItemImpl);
    protected static ListBoxGetIndexDelegate ListBoxGetIndex = new ListBoxGetIndexDelegate(ListBoxGetIndexImpl);
    protected static ListBoxGetItemDelegate ListBoxGetItem = new ListBoxGetItemDelegate(ListBoxGetItemImpl);
    protected static ListBoxGetCountDelegate ListBoxGetCount = new ListBoxGetCountDelegate(ListBoxGetCountImpl);
    /// <summary>
    /// Sets which item is scrolled to the top of the visible area, without changing the selection.
    /// </summary>
    protected static ListBoxSetTopIndexDelegate ListBoxSetTopIndex = new ListBoxSetTopIndexDelegate(ListBoxSetTopIndexImpl);
    protected static GetControlTextDelegate GetControlText = new GetControlTextDelegate(GetControlTextImpl);
    protected static SetControlTextDelegate SetControlText = new SetControlTextDelegate(SetControlTextImpl);
    protected static GetControlFlagDelegate GetControlEnabled = new GetControlFlagDelegate(GetControlEnabledImpl);
    protected static SetControlFlagDelegate SetControlEnabled = new SetControlFlagDelegate(SetControlEnabledImpl);
    protected static GetControlFlagDelegate GetControlVisible = new GetControlFlagDelegate(GetControlVisibleImpl);
    protected static SetControlFlagDelegate SetControlVisible = new SetControlFlagDelegate(SetControlVisibleImpl);
    protected static GetTextBoxFlagDelegate GetTextBoxReadOnly = new GetTextBoxFlagDelegate(GetTextBoxReadOnlyImpl);
    protected static SetTextBoxFlagDelegate SetTextBoxReadOnly = new SetTextBoxFlagDelegate(SetTextBoxReadOnlyImpl);
    protected static GetUpDownValueDelegate GetUpDownValue = new GetUpDownValueDelegate(GetUpDownValueImpl);
    protected static SetUpDownValueDelegate SetUpDownValue = new SetUpDownValueDelegate(SetUpDownValueImpl);
    protected static GetCheckedListBoxCheckedItemsDelegate GetCheckedListBoxCheckedItems = new GetCheckedListBoxCheckedItemsDelegate(GetCheckedListBoxCheckedItemsImpl);
    protected static GetGridSelectedRowCountDelegate GetGridSelectedRowCount= new GetGridSelectedRowCountDelegate(GetGridSelectedRowCountImpl);
    /// <summary>
    /// Takes the form as well as the control because focus is set through the form's ActiveControl,
    /// not through the control itself.
    /// </summary>
    protected static SetFocusDelegate SetFocus = new SetFocusDelegate(SetFocusImpl);

    #region Delegates

    /// <summary>
    /// Each delegate's parameter list matches its Impl method, because Invoke passes the object[]
    /// elements as the arguments in order. An array with a different count or types fails when the
    /// UI thread tries to run the delegate.
    /// </summary>
    protected delegate bool GetToolbarControlEnabledDelegate(ToolStripItem ctl);
    protected delegate void SetToolbarControlEnabledDelegate(ToolStripItem ctl, bool enabled);
    protected delegate bool GetToolbarControlVisibleDelegate(ToolStripItem ctl);
    protected delegate void SetToolbarControlVisibleDelegate(ToolStripItem ctl, bool visible);
    protected delegate string GetToolbarControlTextDelegate(ToolStripItem ctl);
    protected delegate void SetToolbarControlTextDelegate(ToolStripItem ctl, string msg);

    protected delegate void ListBoxBeginUpdateDelegate(ListBox list);
    protected delegate void ListBoxEndUpdateDelegate(ListBox list);
    protected delegate void ListBoxAddItemDelegate(ListBox list, object item);
    protected delegate void ListBoxClearItemsDelegate(ListBox list);

    protected delegate void ListBoxSetIndexDelegate(ListBox list, int index);
    protected delegate void ListBoxSetItemDelegate(ListBox list, object item);
    protected delegate void ListBoxSetTopIndexDelegate(ListBox list, int index);

    protected delegate int ListBoxGetIndexDelegate(ListBox list);
    protected delegate object ListBoxGetItemDelegate(ListBox list);
    protected delegate int ListBoxGetCountDelegate(ListBox list);

    protected delegate string GetControlTextDelegate(Control ctl);
    protected delegate void SetControlTextDelegate(Control ctl, string text);

    protected delegate bool GetControlFlagDelegate(Control ctl);
    protected delegate void SetControlFlagDelegate(Control ctl, bool value);
    
    protected delegate bool GetTextBoxFlagDelegate(TextBox ctl);
    protected delegate void SetTextBoxFlagDelegate(TextBox ctl, bool value);


    protected delegate decimal GetUpDownValueDelegate(NumericUpDown ctl);
    protected delegate void SetUpDownValueDelegate(NumericUpDown ctl, decimal value);

    protected delegate CheckedListBox.CheckedItemCollection GetCheckedListBoxCheckedItemsDelegate(CheckedListBox clb);
    protected delegate int GetGridSelectedRowCountDelegate(DataGridView grid);

    protected delegate void SetFocusDelegate(Form form, Control ctl);
    #endregion

    /// <summary>
    /// A ToolStripItem is not a Control and has no InvokeRequired, so the owning ToolStrip decides
    /// both the thread and the disposal state. An item not yet placed on a strip has a null Owner
    /// and reads as disabled.
    /// </summary>
    static bool GetToolbarControlEnabledImpl(ToolStripItem ctl) {
      if (ctl == null || ctl.Owner == null || ctl.Owner.Disposing || ctl.Owner.IsDisposed)
        return false;
      if (ctl.Owner.InvokeRequired)
        return (bool)ctl.Owner.Invoke(GetToolbarControlEnabled, new object[] { ctl });
      else
        return ctl.Enabled;
    }

    /// <summary>
    /// If the owning strip is gone, the new value is dropped silently and the caller gets no
    /// signal.
    /// </summary>
    static void SetToolbarControlEnabledImpl(ToolStripItem ctl, bool enabled) {
      if (ctl == null || ctl.Owner == null || ctl.Owner.Disposing || ctl.Owner.IsDisposed) return;
      if (ctl.Owner.InvokeRequired)
        ctl.Owner.Invoke(SetToolbarControlEnabled, new object[] { ctl, enabled });
      else
        ctl.Enabled = enabled;
    }

    static bool GetToolbarControlVisibleImpl(ToolStripItem ctl) {
      if (ctl == null || ctl.Owner == null || ctl.Owner.Disposing || ctl.Owner.IsDisposed) return false;
      if (ctl.Owner.InvokeRequired)
        return (bool)ctl.Owner.Invoke(GetToolbarControlVisible, new object[] { ctl });
      else
        return ctl.Visible;
    }

    static void SetToolbarControlVisibleImpl(ToolStripItem ctl, bool visible) {
      if (ctl == null || ctl.Owner == null || ctl.Owner.Disposing || ctl.Owner.IsDisposed) return;
      if (ctl.Owner.InvokeRequired)
        ctl.Owner.Invoke(SetToolbarControlVisible, new object[] { ctl, visible });
      else
        ctl.Visible = visible;
    }

    /// <summary>
    /// Writes go through the owner's thread for the same reason as the Enabled and Visible setters.
    /// </summary>
    static void SetToolbarControlTextImpl(ToolStripItem ctl, string text) {
      if (ctl == null || ctl.Owner == null || ctl.Owner.Disposing || ctl.Owner.IsDisposed) return;
      if (ctl.Owner.InvokeRequired)
        ctl.Owner.Invoke(SetToolbarControlText, new object[] { ctl, text });
      else
        ctl.Text = text;
    }

    static string GetToolbarControlTextImpl(ToolStripItem ctl) {
      // Returns an empty string, not null, when the item or its owner is unavailable, so callers
      // can use the result without a null check.
      if (ctl == null || ctl.Owner == null || ctl.Owner.Disposing || ctl.Owner.IsDisposed) return "";
      if (ctl.Owner.InvokeRequired)
        return (string)ctl.Owner.Invoke(GetToolbarControlText, new object[] { ctl });
      else
        return ctl.Text;
    }

    static string GetControlTextImpl(Control ctl) {
      // Ordinary controls check their own IsDisposed and Disposing flags, unlike toolbar items,
      // which rely on their owner.
      if (ctl == null || ctl.IsDisposed || ctl.Disposing) return "";
      if (ctl.InvokeRequired)
        return (string)ctl.Invoke(GetControlText, new object[] { ctl });
      else
        return ctl.Text;
    }
    
    static void SetControlTextImpl(Control ctl, string txt) {
      if (ctl == null || ctl.IsDisposed || ctl.Disposing) return;
      if (ctl.InvokeRequired)
        ctl.Invoke(SetControlText, new object[] { ctl, txt });
      else
        ctl.Text = txt;
    }


    /// <summary>
    /// WinForms reports Visible as false for a control whose parent is hidden, so this can return
    /// false even after SetControlVisible(ctl, true).
    /// </summary>
    static bool GetControlVisibleImpl(Control ctl) {
      if (ctl == null || ctl.IsDisposed || ctl.Disposing) return false;
      if (ctl.InvokeRequired)
        return (bool)ctl.Invoke(GetControlVisible, new object[] { ctl });
      else
        return ctl.Visible;
    }


    static void SetControlEnabledImpl(Control ctl, bool value) {
      if (ctl == null || ctl.IsDisposed || ctl.Disposing) return;
      if (ctl.InvokeRequired)
        ctl.Invoke(SetControlEnabled, new object[] { ctl, value });
      else
        ctl.Enabled = value;
    }

    static bool GetControlEnabledImpl(Control ctl) {
      if (ctl == null || ctl.IsDisposed || ctl.Disposing) return false;
      if (ctl.InvokeRequired)
        return (bool)ctl.Invoke(GetControlEnabled, new object[] { ctl });
      else
        return ctl.Enabled;
    }


    static void SetControlVisibleImpl(Control ctl, bool value) {
      if (ctl == null || ctl.IsDisposed || ctl.Disposing) return;
      if (ctl.InvokeRequired)
        ctl.Invoke(SetControlVisible, new object[] { ctl, value });
      else
        ctl.Visible = value;
    }

    /// <summary>
    /// A missing or disposed text box reads as not read-only, the same default as a real editable
    /// box.
    /// </summary>
    static bool GetTextBoxReadOnlyImpl(TextBox ctl) {
      if (ctl == null || ctl.IsDisposed || ctl.Disposing) return false;
      if (ctl.InvokeRequired)
        return (bool)ctl.Invoke(GetTextBoxReadOnly, new object[] { ctl });
      else
        return ctl.ReadOnly;
    }

    static void SetTextBoxReadOnlyImpl(TextBox ctl, bool value) {
      if (ctl == null || ctl.IsDisposed || ctl.Disposing) return;
      if (ctl.InvokeRequired)
        ctl.Invoke(SetTextBoxReadOnly, new object[] { ctl, value });
      else
        ctl.ReadOnly = value;
    }

    static decimal GetUpDownValueImpl(NumericUpDown ctl) {
      // The 0 returned for a missing or disposed control cannot be told apart from a real value of
      // 0.
      if (ctl == null || ctl.IsDisposed || ctl.Disposing) return 0;
      if (ctl.InvokeRequired)
        return (decimal)ctl.Invoke(GetUpDownValue, new object[] { ctl });
      else
        return ctl.Value;
    }

    /// <summary>
    /// The NumericUpDown.Value setter throws ArgumentOutOfRangeException outside Minimum..Maximum.
    /// With Minimum 0 and Maximum 100, passing 150 throws on the UI thread, and Invoke rethrows it
    /// to the caller.
    /// </summary>
    static void SetUpDownValueImpl(NumericUpDown ctl, decimal value) {
      if (ctl == null || ctl.IsDisposed || ctl.Disposing) return;
      if (ctl.InvokeRequired)
        ctl.Invoke(SetUpDownValue, new object[] { ctl, value });
      else
        ctl.Value = value;
    }

    static CheckedListBox.CheckedItemCollection GetCheckedListBoxCheckedItemsImpl(CheckedListBox clb) {
      // Returns null when the control is unavailable, so callers must check for null before
      // enumerating.
      if (clb == null || clb.IsDisposed || clb.Disposing) return null;

      if (clb.InvokeRequired)
        return (CheckedListBox.CheckedItemCollection)clb.Invoke(GetCheckedListBoxCheckedItems, new object[] { clb });
      else
        return clb.CheckedItems;
    }

    /// <summary>
    /// Clears only the Items collection and leaves properties such as TopIndex to the list box.
    /// </summary>
    static void ListBoxClearItemsImpl(ListBox lb) {
      if (lb == null || lb.IsDisposed || lb.Disposing) return;
      if (lb.InvokeRequired)
        lb.Invoke(ListBoxClearItems, new object[] { lb });
      else
        lb.Items.Clear();
    }

    /// <summary>
    /// Passing -1 clears the selection. Any other value outside 0..Count-1 makes the SelectedIndex
    /// setter throw, and that exception reaches the caller through Invoke.
    /// </summary>
    static void ListBoxSetIndexImpl(ListBox lb, int i) {
      if (lb == null || lb.IsDisposed || lb.Disposing) return;
      if (lb.InvokeRequired)
        lb.Invoke(ListBoxSetIndex, new object[] { lb, i });
      else
        lb.SelectedIndex = i;
    }

    
    /// <summary>
    /// Selects the first item equal to the given object. If no item matches, the selection is left
    /// as the list box handles it.
    /// </summary>
    static void ListBoxSetItemImpl(ListBox lb, object item) {
      if (lb == null || lb.IsDisposed || lb.Disposing) return;
      if (lb.InvokeRequired)
        lb.Invoke(ListBoxSetItem, new object[] { lb, item });
      else
        lb.SelectedItem = item;
    }

    
    static int ListBoxGetIndexImpl(ListBox lb) {
      // -1 means both "nothing selected" and "list box unavailable", so callers cannot tell those
      // cases apart.
      if (lb == null || lb.IsDisposed || lb.Disposing) return -1;
      if (lb.InvokeRequired)
        return (int)lb.Invoke(ListBoxGetIndex, new object[] { lb });
      else
        return lb.SelectedIndex;
    }

    
    static object ListBoxGetItemImpl(ListBox lb) {
      // null likewise covers both "no selection" and "list box unavailable".
      if (lb == null || lb.IsDisposed || lb.Disposing) return null;
      if (lb.InvokeRequired)
        return lb.Invoke(ListBoxGetItem, new object[] { lb });
      else
        return lb.SelectedItem;
    }

    
    /// <summary>
    /// Reports the number of items, not the number selected. An unavailable list box counts as
    /// empty.
    /// </summary>
    static int ListBoxGetCountImpl(ListBox lb) {
      if (lb == null || lb.IsDisposed || lb.Disposing) return 0;
      if (lb.InvokeRequired)
        return (int)lb.Invoke(ListBoxGetCount, new object[] { lb });
      else
        return lb.Items.Count;
    }

    
    /// <summary>
    /// The list box keeps TopIndex within its item range, so a large value scrolls as far as the
    /// list allows.
    /// </summary>
    static void ListBoxSetTopIndexImpl(ListBox lb, int i) {
      if (lb == null || lb.IsDisposed || lb.Disposing) return;
      if (lb.InvokeRequired)
        lb.Invoke(ListBoxSetTopIndex, new object[] { lb, i });
      else
        lb.TopIndex = i;
    }

    /// <summary>
    /// Every BeginUpdate needs a matching EndUpdate, or the list stops repainting. If the list box
    /// is disposed between the two calls, both are simply skipped.
    /// </summary>
    static void ListBoxBeginUpdateImpl(ListBox lb) {
      if (lb == null || lb.IsDisposed || lb.Disposing) return;
      if (lb.InvokeRequired)
        lb.Invoke(ListBoxBeginUpdate, new object[] { lb });
      else
        lb.BeginUpdate();
    }

    static void ListBoxEndUpdateImpl(ListBox lb) {
      if (lb == null || lb.IsDisposed || lb.Disposing) return;
      if (lb.InvokeRequired)
        lb.Invoke(ListBoxEndUpdate, new object[] { lb });
      else
        lb.EndUpdate();
    }

    /// <summary>Add items to a list box. In WinForms, controls should only be modified on the thread that created them.</summary>
    static void ListBoxAddItemImpl(ListBox lb, object obj) {
      // Items can be any object. The list box shows each one through its own display formatting,
      // usually ToString.
      if (lb == null || lb.IsDisposed || lb.Disposing) return;
      if (lb.InvokeRequired)
        lb.Invoke(ListBoxAddItem, new object[] { lb, obj });
      else
        lb.Items.Add(obj);
    }

    static void SetFocusImpl(Form form, Control ctl) {
      // Unlike the other Impls, this checks the form's IsDisposed but not its Disposing flag.
      if (ctl == null || ctl.IsDisposed || ctl.Disposing || form == null || form.IsDisposed) return;
      // The control's thread decides whether to marshal, but the call is sent through the form,
      // and the re-entered Impl then sets ActiveControl on the UI thread.
      if (ctl.InvokeRequired)
        form.Invoke(SetFocus, new object[] { form, ctl });
      else
        form.ActiveControl = ctl;
    }

    /// <summary>
    /// DataGridView.SelectedRows lists only rows selected as whole rows, so selecting single cells
    /// can leave this count at 0. An unavailable grid also returns 0.
    /// </summary>
    static int GetGridSelectedRowCountImpl(DataGridView grid) {
      if (grid == null || grid.IsDisposed || grid.Disposing) return 0;
      if (grid.InvokeRequired)
        return (int)grid.Invoke(GetGridSelectedRowCount, new object[] { grid });
      else
        return grid.SelectedRows.Count;
    }
  }
}
