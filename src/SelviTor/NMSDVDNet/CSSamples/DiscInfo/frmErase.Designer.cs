namespace SelviTor.NMSDVDNet.CSSamples.DiscInfo
{
    partial class frmErase : global::System.Windows.Forms.Form
    {
        private global::System.ComponentModel.IContainer components = null;

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            global::System.ComponentModel.ComponentResourceManager resources = new global::System.ComponentModel.ComponentResourceManager(typeof(frmErase));
            this.btnCancel = new global::System.Windows.Forms.Button();
            this.chkQuikErase = new global::System.Windows.Forms.CheckBox();
            this.btnErase = new global::System.Windows.Forms.Button();
            this.lblStatus = new global::System.Windows.Forms.Label();
            this.lblEraseMsg = new global::System.Windows.Forms.Label();
            this.prgErase = new global::System.Windows.Forms.ProgressBar();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            this.btnCancel.BackColor = global::System.Drawing.SystemColors.Control;
            this.btnCancel.Cursor = global::System.Windows.Forms.Cursors.Default;
            this.btnCancel.Font = new global::System.Drawing.Font("Arial", 8f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnCancel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            this.btnCancel.Location = new global::System.Drawing.Point(275, 39);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            this.btnCancel.Size = new global::System.Drawing.Size(81, 25);
            this.btnCancel.TabIndex = 9;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = false;
            this.btnCancel.Click += new global::System.EventHandler(this.btnCancel_Click);
            // 
            // chkQuikErase
            // 
            this.chkQuikErase.BackColor = global::System.Drawing.SystemColors.Control;
            this.chkQuikErase.Checked = true;
            this.chkQuikErase.CheckState = global::System.Windows.Forms.CheckState.Checked;
            this.chkQuikErase.Cursor = global::System.Windows.Forms.Cursors.Default;
            this.chkQuikErase.Font = new global::System.Drawing.Font("Arial", 8f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkQuikErase.ForeColor = global::System.Drawing.SystemColors.ControlText;
            this.chkQuikErase.Location = new global::System.Drawing.Point(24, 16);
            this.chkQuikErase.Name = "chkQuikErase";
            this.chkQuikErase.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            this.chkQuikErase.Size = new global::System.Drawing.Size(144, 15);
            this.chkQuikErase.TabIndex = 6;
            this.chkQuikErase.Text = "Perform Quick Erase";
            this.chkQuikErase.UseVisualStyleBackColor = false;
            // 
            // btnErase
            // 
            this.btnErase.BackColor = global::System.Drawing.SystemColors.Control;
            this.btnErase.Cursor = global::System.Windows.Forms.Cursors.Default;
            this.btnErase.Font = new global::System.Drawing.Font("Arial", 8f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnErase.ForeColor = global::System.Drawing.SystemColors.ControlText;
            this.btnErase.Location = new global::System.Drawing.Point(275, 8);
            this.btnErase.Name = "btnErase";
            this.btnErase.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            this.btnErase.Size = new global::System.Drawing.Size(81, 25);
            this.btnErase.TabIndex = 5;
            this.btnErase.Text = "&Erase";
            this.btnErase.UseVisualStyleBackColor = false;
            this.btnErase.Click += new global::System.EventHandler(this.btnErase_Click);
            // 
            // lblStatus
            // 
            this.lblStatus.BackColor = global::System.Drawing.SystemColors.Control;
            this.lblStatus.Cursor = global::System.Windows.Forms.Cursors.Default;
            this.lblStatus.Font = new global::System.Drawing.Font("Arial", 8.25f, global::System.Drawing.FontStyle.Bold, global::System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblStatus.ForeColor = global::System.Drawing.SystemColors.ControlText;
            this.lblStatus.Location = new global::System.Drawing.Point(82, 112);
            this.lblStatus.Name = "lblStatus";
            this.lblStatus.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            this.lblStatus.Size = new global::System.Drawing.Size(214, 16);
            this.lblStatus.TabIndex = 8;
            this.lblStatus.TextAlign = global::System.Drawing.ContentAlignment.TopCenter;
            // 
            // lblEraseMsg
            // 
            this.lblEraseMsg.BackColor = global::System.Drawing.SystemColors.Control;
            this.lblEraseMsg.Cursor = global::System.Windows.Forms.Cursors.Default;
            this.lblEraseMsg.Font = new global::System.Drawing.Font("Arial", 8f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblEraseMsg.ForeColor = global::System.Drawing.SystemColors.ControlText;
            this.lblEraseMsg.Location = new global::System.Drawing.Point(23, 40);
            this.lblEraseMsg.Name = "lblEraseMsg";
            this.lblEraseMsg.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            this.lblEraseMsg.Size = new global::System.Drawing.Size(235, 64);
            this.lblEraseMsg.TabIndex = 7;
            this.lblEraseMsg.Text = resources.GetString("lblEraseMsg.Text");
            // 
            // prgErase
            // 
            this.prgErase.Location = new global::System.Drawing.Point(25, 136);
            this.prgErase.Name = "prgErase";
            this.prgErase.Size = new global::System.Drawing.Size(328, 24);
            this.prgErase.TabIndex = 10;
            // 
            // frmErase
            // 
            this.AutoScaleBaseSize = new global::System.Drawing.Size(5, 13);
            this.ClientSize = new global::System.Drawing.Size(378, 175);
            this.Controls.Add(this.prgErase);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.chkQuikErase);
            this.Controls.Add(this.btnErase);
            this.Controls.Add(this.lblStatus);
            this.Controls.Add(this.lblEraseMsg);
            this.FormBorderStyle = global::System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((global::System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmErase";
            this.StartPosition = global::System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Erase Re-Writable CD/DVD";
            this.Closing += new global::System.ComponentModel.CancelEventHandler(this.frmErase_Closing);
            this.ResumeLayout(false);

        }

        #endregion

        public global::System.Windows.Forms.CheckBox chkQuikErase;
        public global::System.Windows.Forms.Label lblStatus;
        public global::System.Windows.Forms.Label lblEraseMsg;
        public global::System.Windows.Forms.Button btnCancel;
        public global::System.Windows.Forms.Button btnErase;
        private global::System.Windows.Forms.ProgressBar prgErase;
    }
}
