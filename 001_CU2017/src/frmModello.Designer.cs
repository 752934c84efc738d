namespace CU2017
{
    partial class frmModello
    {
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.DataGridView dgvD;
        private System.Windows.Forms.Button cmdApriCU;

        private void InitializeComponent()
        {
            this.dgvD = new System.Windows.Forms.DataGridView();
            this.cmdApriCU = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.dgvD)).BeginInit();
            this.SuspendLayout();
            //
            // dgvD
            //
            this.dgvD.AllowUserToAddRows = false;
            this.dgvD.AllowUserToDeleteRows = false;
            this.dgvD.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.dgvD.Location = new System.Drawing.Point(12, 12);
            this.dgvD.MultiSelect = false;
            this.dgvD.Name = "dgvD";
            this.dgvD.ReadOnly = true;
            this.dgvD.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvD.Size = new System.Drawing.Size(560, 300);
            //
            // cmdApriCU
            //
            this.cmdApriCU.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.cmdApriCU.Location = new System.Drawing.Point(472, 322);
            this.cmdApriCU.Name = "cmdApriCU";
            this.cmdApriCU.Size = new System.Drawing.Size(100, 27);
            this.cmdApriCU.Text = "Apri CU";
            this.cmdApriCU.Click += new System.EventHandler(this.cmdApriCU_Click);
            //
            // frmModello
            //
            this.ClientSize = new System.Drawing.Size(584, 361);
            this.Controls.Add(this.dgvD);
            this.Controls.Add(this.cmdApriCU);
            this.Name = "frmModello";
            this.Text = "CU 2017 - Percipienti";
            ((System.ComponentModel.ISupportInitialize)(this.dgvD)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
