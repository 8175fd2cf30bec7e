/*
 * Shows a long database job's progress: the caller passes each step to UpdateProgress, which
 * updates the bar and label, runs pending UI events and returns false once Cancel is clicked.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace LorlaVel.POSConnector.RMS
{
    public class DatabaseProgress : Form
    {
        private IContainer components;
        private Button btnCancel;
        private Label lblStatus;
        private ProgressBar pbDatabase;
        /// <summary>
        /// Only the Cancel button clears this and nothing resets it, so every later UpdateProgress
        /// call returns false.
        /// </summary>
        private bool _continue = true;

        public DatabaseProgress()
        {
            InitializeComponent();
        }

        private void button1_Click(object sender, EventArgs e)
        {
            _continue = false;
        }

        public bool UpdateProgress(string msg, int progress, int total)
        {
            // Maximum is set before Value so that a progress within the new total is accepted.
            pbDatabase.Maximum = total;
            pbDatabase.Value = progress;
            lblStatus.Text = msg;
            Application.DoEvents();
            return _continue;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(DatabaseProgress));
            btnCancel = new Button();
            lblStatus = new Label();
            pbDatabase = new ProgressBar();
            SuspendLayout();
            // 
            // btnCancel
            // 
            btnCancel.Location = new Point(138, 137);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new Size(75, 23);
            btnCancel.TabIndex = 0;
            btnCancel.Text = "Cancel";
            btnCancel.UseVisualStyleBackColor = true;
            btnCancel.Click += new EventHandler(button1_Click);
            // 
            // lblStatus
            // 
            lblStatus.Location = new Point(38, 35);
            lblStatus.Name = "lblStatus";
            lblStatus.Size = new Size(279, 22);
            lblStatus.TabIndex = 1;
            // 
            // pbDatabase
            // 
            pbDatabase.Location = new Point(12, 97);
            pbDatabase.Name = "pbDatabase";
            pbDatabase.Size = new Size(326, 23);
            pbDatabase.TabIndex = 2;
            // 
            // DatabaseProgress
            // 
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(350, 172);
            ControlBox = false;
            Controls.Add(pbDatabase);
            Controls.Add(lblStatus);
            Controls.Add(btnCancel);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            Icon = (Icon)resources.GetObject("$this.Icon");
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "DatabaseProgress";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Updating database";
            ResumeLayout(false);
        }
    }
}
