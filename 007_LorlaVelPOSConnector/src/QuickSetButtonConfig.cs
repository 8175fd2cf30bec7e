/*
 * Builds the "QuickSet Buttons" settings tab, in which an administrator adds, edits, deletes and
 * reorders QuickSetButton entries. CreatePage must run before LoadPage, which fills the list from
 * ConnectorSettings.Current.CustomerQuickSetButtons. ValidateOK writes the list back into those
 * in-memory settings. ProcessOK then saves them, while ProcessCancel reloads them to undo that
 * write. SetButtonState keeps Edit, Delete and the Move buttons enabled only when the selection
 * gives them a valid target, and the click handlers rely on that.
 */
using System;
using System.Windows.Forms;
using LorlaVel.VSFramework.OrderProcessing;
using LorlaVel.POSConnector.Core;

namespace LorlaVel.POSConnector
{
	[ExtensionConfigPage("QuickSetButtonConfig", RequireAdmin = true, ExposeToOtherExtensions = false)]
	public class QuickSetButtonConfig
	{
		private IConfiguration _config;

		private TabPage _page;
		private ListBox _lbButtons;
		private Button _btnAdd;
		private Button _btnEdit;
		private Button _btnDelete;
		private Button _btnMoveUp;
		private Button _btnMoveDown;

		public QuickSetButtonConfig(IConfiguration config)
		{
			_config = config;
		}

		public TabPage CreatePage()
		{
			_page = new TabPage();
			// Layout is suspended while the controls are added and resumed once at the end,
			// instead of running after each addition.
			_page.SuspendLayout();

			// _lbButtons
			_lbButtons = new ListBox();
			_lbButtons.Location = new System.Drawing.Point(10, 10);
			_lbButtons.Name = "lbButtons";
			_lbButtons.Size = new System.Drawing.Size(270, 150);
			_lbButtons.TabIndex = 0;
			_lbButtons.DoubleClick += new System.EventHandler(_lbButtons_DoubleClick);
			_lbButtons.SelectedIndexChanged += new System.EventHandler(_lbButtons_SelectedIndexChanged);

			// _btnAdd
			_btnAdd = new Button();
			_btnAdd.Location = new System.Drawing.Point(20, 165);
			_btnAdd.Size = new System.Drawing.Size(70, 30);
			_btnAdd.Text = "Add";
			_btnAdd.TabIndex = 1;
			_btnAdd.Click += new System.EventHandler(_btnAdd_Click);

			// _btnEdit
			_btnEdit = new Button();
			_btnEdit.Location = new System.Drawing.Point(105, 165);
			_btnEdit.Size = new System.Drawing.Size(70, 30);
			_btnEdit.Text = "Edit";
			_btnEdit.TabIndex = 2;
			_btnEdit.Click += new System.EventHandler(_btnEdit_Click);

			// _btnDelete
			_btnDelete = new Button();
			_btnDelete.Location = new System.Drawing.Point(190, 165);
			_btnDelete.Size = new System.Drawing.Size(70, 30);
			_btnDelete.Text = "Delete";
			_btnDelete.TabIndex = 3;
			_btnDelete.Click += new System.EventHandler(_btnDelete_Click);

			// _btnMoveUp
			_btnMoveUp = new Button();
			_btnMoveUp.Location = new System.Drawing.Point(300, 20);
			_btnMoveUp.Size = new System.Drawing.Size(90, 30);
			_btnMoveUp.Text = "Move Up";
			_btnMoveUp.TabIndex = 4;
			_btnMoveUp.Click += new System.EventHandler(_btnMoveUp_Click);

			// _btnMoveDown
			_btnMoveDown = new Button();
			_btnMoveDown.Location = new System.Drawing.Point(300, 55);
			_btnMoveDown.Size = new System.Drawing.Size(90, 30);
			_btnMoveDown.Text = "Move Down";
			_btnMoveDown.TabIndex = 5;
			_btnMoveDown.Click += new System.EventHandler(_btnMoveDown_Click);

			_page.Controls.Add(_btnAdd);
			_page.Controls.Add(_btnEdit);
			_page.Controls.Add(_btnDelete);
			_page.Controls.Add(_btnMoveUp);
			_page.Controls.Add(_btnMoveDown);
			_page.Controls.Add(_lbButtons);
			// The page font is Tahoma at 9.75 points, and the child controls inherit it.
			_page.Font = new System.Drawing.Font("Tahoma", 9.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte) (0)));
			_page.Padding = new Padding(3, 4, 3, 4);
			_page.Name = "tabQuickSetButtons";
			_page.Text = "QuickSet Buttons";

			_page.ResumeLayout(false);
			_page.PerformLayout();

			return _page;
		}

		private void _btnEdit_Click(object sender, EventArgs e)
		{
			EditSelectedButton();
		}

		private void _btnAdd_Click(object sender, EventArgs e)
		{
			using (QuickSetButtonForm form = new QuickSetButtonForm())
			{
				form.Text = "Create New QuickSet Button";

				// The dialog is modal and owned by the host's window. The form is disposed by the
				// using block whatever the result.
				DialogResult result = form.ShowDialog(_config.GetOwnerWindow());

				if (result == DialogResult.OK)
				{
					QuickSetButton button = new QuickSetButton();
					button.ButtonText = form.ButtonText;
					button.AccountNumber = form.AccountNumber;

					_lbButtons.BeginUpdate();
					_lbButtons.Items.Add(button);
					// Selecting the new last item fires SelectedIndexChanged, which refreshes the
					// button states.
					_lbButtons.SelectedIndex = _lbButtons.Items.Count - 1;
					_lbButtons.EndUpdate();
				}
			}
		}

		private void _btnMoveDown_Click(object sender, EventArgs e)
		{
			SwapButtons(_lbButtons.SelectedIndex, _lbButtons.SelectedIndex + 1);
			SetButtonState();
		}

		private void _btnMoveUp_Click(object sender, EventArgs e)
		{
			SwapButtons(_lbButtons.SelectedIndex, _lbButtons.SelectedIndex - 1);
			SetButtonState();
		}

		private void _btnDelete_Click(object sender, EventArgs e)
		{
			_lbButtons.BeginUpdate();

			int selectedIndex = _lbButtons.SelectedIndex;
			// Delete is enabled only while an item is selected, so selectedIndex is at least 0
			// here.
			_lbButtons.Items.RemoveAt(selectedIndex);
			// If the removed item was last, the selection moves to the new last item. For example,
			// deleting index 2 of 3 selects 1. Deleting the only item sets the index to -1, which
			// clears the selection.
			if (selectedIndex >= _lbButtons.Items.Count)
			{
				_lbButtons.SelectedIndex = selectedIndex - 1;
			}
			else
			{
				_lbButtons.SelectedIndex = selectedIndex;
			}
			_lbButtons.EndUpdate();
		}

		private void _lbButtons_SelectedIndexChanged(object sender, EventArgs e)
		{
			SetButtonState();
		}

		private void _lbButtons_DoubleClick(object sender, EventArgs e)
		{
			// A double-click with nothing selected does nothing, because EditSelectedButton casts
			// SelectedItem.
			if (_lbButtons.SelectedIndex < 0)
				return;

			EditSelectedButton();
		}

		private void EditSelectedButton()
		{
			using (QuickSetButtonForm form = new QuickSetButtonForm())
			{
				form.Text = "Edit QuickSet Button";
				// The dialog edits the list's own object in place, so a cancelled dialog leaves it
				// unchanged.
				QuickSetButton button = (QuickSetButton) _lbButtons.SelectedItem;
				form.AccountNumber = button.AccountNumber;
				form.ButtonText = button.ButtonText;

				DialogResult result = form.ShowDialog(_config.GetOwnerWindow());

				if (result == DialogResult.OK)
				{
					button.ButtonText = form.ButtonText;
					button.AccountNumber = form.AccountNumber;

					_lbButtons.BeginUpdate();
					int selectedIndex = _lbButtons.SelectedIndex;
					// The same object is reinserted and its old slot removed so that the ListBox
					// redraws its text. A ListBox does not notice property changes on an item it
					// already holds.
					_lbButtons.Items.Insert(selectedIndex, button);
					_lbButtons.Items.RemoveAt(selectedIndex + 1);
					_lbButtons.SelectedIndex = selectedIndex;
					_lbButtons.EndUpdate();
				}
			}
		}

		public void LoadPage()
		{
			foreach (string serializedButton in ConnectorSettings.Current.CustomerQuickSetButtons)
			{
				_lbButtons.Items.Add(QuickSetButton.Deserialize(serializedButton));
			}

			// The first entry is selected only when some entry exists.
			if (_lbButtons.Items.Count > 0)
			{
				_lbButtons.SelectedIndex = 0;
			}

			// SetButtonState is called directly because an empty list fires no selection change.
			SetButtonState();
		}

		public bool ValidateOK()
		{
			// The stored list is replaced, sized to the item count. Each item is serialized back
			// in display order. Every item must be a QuickSetButton.
			ConnectorSettings.Current.CustomerQuickSetButtons = new System.Collections.Generic.List<string>(_lbButtons.Items.Count);
			foreach (QuickSetButton button in _lbButtons.Items)
			{
				ConnectorSettings.Current.CustomerQuickSetButtons.Add(QuickSetButton.Serialize(button));
			}

			return true;
		}

		public void ProcessCancel()
		{
			// QuickSetButton list has already been written out... reload it now.
			ConnectorSettings.Current.Load();
		}

		public bool ProcessOK()
		{
			ConnectorSettings.Current.Save();
			return true;
		}

		private void SetButtonState()
		{
			_btnMoveUp.Enabled = (_lbButtons.SelectedIndex > 0);
			// Move Down needs an item below the selection. With 3 items, it is enabled for indices
			// 0 and 1 only.
			_btnMoveDown.Enabled = ((_lbButtons.SelectedIndex >= 0) && (_lbButtons.SelectedIndex < (_lbButtons.Items.Count - 1)));

			_btnEdit.Enabled = (_lbButtons.SelectedIndex >= 0);
			_btnDelete.Enabled = (_lbButtons.SelectedIndex >= 0);
		}

		/// <summary>
		/// The two indices must be adjacent and both in range; the Move button states ensure this.
		/// The item at max is inserted at min, and the old copy, now shifted to max + 1, is
		/// removed. For example, with A,B,C and B selected, moving up gives B,A,B,C and then B,A,C,
		/// and index 0 is selected.
		/// </summary>
		private void SwapButtons(int index1, int index2)
		{
			int min;
			int max;
			if (index1 < index2)
			{
				min = index1;
				max = index2;
			}
			else
			{
				min = index2;
				max = index1;
			}
			_lbButtons.BeginUpdate();
			_lbButtons.Items.Insert(min, _lbButtons.Items[max]);
			_lbButtons.Items.RemoveAt(max + 1);
			// index2 is the target slot, so the moved item stays selected.
			_lbButtons.SelectedIndex = index2;
			_lbButtons.EndUpdate();
		}
	}
}
