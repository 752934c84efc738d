namespace CU2017
{
    partial class frmCU
    {
        private System.Windows.Forms.RadioButton optTipoInvio_1;
        private System.Windows.Forms.RadioButton optTipoInvio_2;
        private System.Windows.Forms.CheckBox chkQuadroG;
        private System.Windows.Forms.GroupBox fraQuadroG;
        private System.Windows.Forms.NumericUpDown udNModuliG;
        private System.Windows.Forms.TextBox txtDB001284;
        private System.Windows.Forms.TextBox txtDB001478;
        private System.Windows.Forms.CheckBox chkQuadroH;
        private System.Windows.Forms.GroupBox fraQuadroH;
        private System.Windows.Forms.NumericUpDown udNModuliH;
        private System.Windows.Forms.TextBox txtAU001001;
        private System.Windows.Forms.Button cmdHelpAnnotazioni;

        private void InitializeComponent()
        {
            this.optTipoInvio_1 = new System.Windows.Forms.RadioButton();
            this.optTipoInvio_2 = new System.Windows.Forms.RadioButton();
            this.chkQuadroG = new System.Windows.Forms.CheckBox();
            this.fraQuadroG = new System.Windows.Forms.GroupBox();
            this.udNModuliG = new System.Windows.Forms.NumericUpDown();
            this.txtDB001284 = new System.Windows.Forms.TextBox();
            this.txtDB001478 = new System.Windows.Forms.TextBox();
            this.chkQuadroH = new System.Windows.Forms.CheckBox();
            this.fraQuadroH = new System.Windows.Forms.GroupBox();
            this.udNModuliH = new System.Windows.Forms.NumericUpDown();
            this.txtAU001001 = new System.Windows.Forms.TextBox();
            this.cmdHelpAnnotazioni = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.udNModuliG)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.udNModuliH)).BeginInit();
            this.fraQuadroG.SuspendLayout();
            this.fraQuadroH.SuspendLayout();
            this.SuspendLayout();
            //
            // optTipoInvio_1
            //
            this.optTipoInvio_1.Checked = true;
            this.optTipoInvio_1.Location = new System.Drawing.Point(12, 12);
            this.optTipoInvio_1.Name = "optTipoInvio_1";
            this.optTipoInvio_1.Size = new System.Drawing.Size(180, 24);
            this.optTipoInvio_1.Text = "Tipo invio 1";
            //
            // optTipoInvio_2
            //
            this.optTipoInvio_2.Location = new System.Drawing.Point(200, 12);
            this.optTipoInvio_2.Name = "optTipoInvio_2";
            this.optTipoInvio_2.Size = new System.Drawing.Size(180, 24);
            this.optTipoInvio_2.Text = "Tipo invio 2";
            this.optTipoInvio_2.CheckedChanged += new System.EventHandler(this.optTipoInvio_2_CheckedChanged);
            //
            // chkQuadroG
            //
            this.chkQuadroG.Checked = true;
            this.chkQuadroG.Location = new System.Drawing.Point(12, 48);
            this.chkQuadroG.Name = "chkQuadroG";
            this.chkQuadroG.Size = new System.Drawing.Size(180, 24);
            this.chkQuadroG.Text = "Quadro G";
            this.chkQuadroG.CheckedChanged += new System.EventHandler(this.chkQuadroG_CheckedChanged);
            //
            // fraQuadroG
            //
            this.fraQuadroG.Controls.Add(this.udNModuliG);
            this.fraQuadroG.Controls.Add(this.txtDB001284);
            this.fraQuadroG.Controls.Add(this.txtDB001478);
            this.fraQuadroG.Location = new System.Drawing.Point(12, 76);
            this.fraQuadroG.Name = "fraQuadroG";
            this.fraQuadroG.Size = new System.Drawing.Size(460, 60);
            this.fraQuadroG.Text = "Modulo G: DB001284, DB001478";
            //
            // udNModuliG
            //
            this.udNModuliG.Location = new System.Drawing.Point(12, 24);
            this.udNModuliG.Minimum = 1;
            this.udNModuliG.Name = "udNModuliG";
            this.udNModuliG.Size = new System.Drawing.Size(60, 24);
            this.udNModuliG.ValueChanged += new System.EventHandler(this.udNModuliG_ValueChanged);
            //
            // txtDB001284
            //
            this.txtDB001284.Location = new System.Drawing.Point(90, 24);
            this.txtDB001284.Name = "txtDB001284";
            this.txtDB001284.Size = new System.Drawing.Size(170, 24);
            this.txtDB001284.Click += new System.EventHandler(this.txtDB001284_Click);
            //
            // txtDB001478
            //
            this.txtDB001478.Location = new System.Drawing.Point(276, 24);
            this.txtDB001478.Name = "txtDB001478";
            this.txtDB001478.Size = new System.Drawing.Size(170, 24);
            this.txtDB001478.Click += new System.EventHandler(this.txtDB001478_Click);
            //
            // chkQuadroH
            //
            this.chkQuadroH.Checked = true;
            this.chkQuadroH.Location = new System.Drawing.Point(12, 148);
            this.chkQuadroH.Name = "chkQuadroH";
            this.chkQuadroH.Size = new System.Drawing.Size(180, 24);
            this.chkQuadroH.Text = "Quadro H";
            this.chkQuadroH.CheckedChanged += new System.EventHandler(this.chkQuadroH_CheckedChanged);
            //
            // fraQuadroH
            //
            this.fraQuadroH.Controls.Add(this.udNModuliH);
            this.fraQuadroH.Controls.Add(this.txtAU001001);
            this.fraQuadroH.Location = new System.Drawing.Point(12, 176);
            this.fraQuadroH.Name = "fraQuadroH";
            this.fraQuadroH.Size = new System.Drawing.Size(460, 60);
            this.fraQuadroH.Text = "Modulo H: AU001001";
            //
            // udNModuliH
            //
            this.udNModuliH.Location = new System.Drawing.Point(12, 24);
            this.udNModuliH.Minimum = 1;
            this.udNModuliH.Name = "udNModuliH";
            this.udNModuliH.Size = new System.Drawing.Size(60, 24);
            this.udNModuliH.ValueChanged += new System.EventHandler(this.udNModuliH_ValueChanged);
            //
            // txtAU001001
            //
            this.txtAU001001.Location = new System.Drawing.Point(90, 24);
            this.txtAU001001.Name = "txtAU001001";
            this.txtAU001001.Size = new System.Drawing.Size(170, 24);
            //
            // cmdHelpAnnotazioni
            //
            this.cmdHelpAnnotazioni.Location = new System.Drawing.Point(12, 248);
            this.cmdHelpAnnotazioni.Name = "cmdHelpAnnotazioni";
            this.cmdHelpAnnotazioni.Size = new System.Drawing.Size(140, 27);
            this.cmdHelpAnnotazioni.Text = "Annotazioni...";
            this.cmdHelpAnnotazioni.Click += new System.EventHandler(this.cmdHelpAnnotazioni_Click);
            //
            // frmCU
            //
            this.ClientSize = new System.Drawing.Size(484, 287);
            this.Controls.Add(this.optTipoInvio_1);
            this.Controls.Add(this.optTipoInvio_2);
            this.Controls.Add(this.chkQuadroG);
            this.Controls.Add(this.fraQuadroG);
            this.Controls.Add(this.chkQuadroH);
            this.Controls.Add(this.fraQuadroH);
            this.Controls.Add(this.cmdHelpAnnotazioni);
            this.Name = "frmCU";
            this.Text = "CU 2017";
            ((System.ComponentModel.ISupportInitialize)(this.udNModuliG)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.udNModuliH)).EndInit();
            this.fraQuadroG.ResumeLayout(false);
            this.fraQuadroG.PerformLayout();
            this.fraQuadroH.ResumeLayout(false);
            this.fraQuadroH.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
