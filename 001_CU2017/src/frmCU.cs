/*
 * Edits one recipient's CU data in sections G and H. ApriCU stores the recipient number, reads the
 * G1 and H rows for the modules shown in the two up-down controls through RiempiDatiHG, and copies
 * them into the text boxes with RiempiCampiGH. Changing a module count clears that section's boxes
 * and reloads only its row. The send-type option and the G and H check boxes enable or disable the
 * section frames.
 */
using System;
using System.Windows.Forms;
using ADODB;
using Janus.Windows.EditControls;
using Janus.Windows.GridEX;
using Janus.Windows.GridEX.EditControls;
using Microsoft.VisualBasic.CompilerServices;

namespace CU2017
{
    public partial class frmCU : System.Windows.Forms.Form
    {
        /// <summary>
        /// Set by ApriCU and reused by both module handlers, so ApriCU has to run before a module
        /// change can load the right rows.
        /// </summary>
        private long ProgressivoCU;
        /// <summary>
        /// Holds the two G1 columns in select order, and RiempiCampiGH reads indexes 0 and 1, so a
        /// row must give at least two values. The empty defaults leave the boxes blank before any
        /// load.
        /// </summary>
        private string[] ValoriG = { "", "" };
        private string[] ValoriH = { "" };

        public frmCU()
        {
            InitializeComponent();
        }

        /// <summary>Loads the CU of one recipient, from module 1 of G and of H.</summary>
        public void ApriCU(long progressivo)
        {
            ProgressivoCU = progressivo;
            Text = "CU 2017 - percipiente " + progressivo;
            // Arguments go H flag and module first, then G, the reverse of the method name; here
            // both sections are loaded.
            RiempiDatiHG(ProgressivoCU, true, udNModuliH.Value, true, udNModuliG.Value);
            RiempiCampiGH();
        }

        private void SvuotaCampiGH(bool G, bool H)
        {
            if (G)
            {
                txtDB001284.Text = "";
                txtDB001478.Text = "";
            }
            if (H)
            {
                txtAU001001.Text = "";
            }
        }

        /// <summary>
        /// Reads the G1 row of the recipient and module moduloG when caricaG is set, and the H row
        /// of module moduloH when caricaH is set, and keeps them for RiempiCampiGH. A module with
        /// no row gives empty values.
        /// </summary>
        private void RiempiDatiHG(long progressivo, bool caricaH, decimal moduloH, bool caricaG, decimal moduloG)
        {
            ADODB.Connection connessione = Dati.ApriConnessione();
            // Parameters bind in the order of the question marks: company code, front page ID,
            // recipient, then the module cast from decimal to int.
            if (caricaG)
                ValoriG = Dati.PrimaRiga(Dati.Esegui(connessione, "SELECT DB001284, DB001478 FROM G1 WHERE CodiceAz=? AND ID=? AND PROGRESSIVO=? AND MODULO=?", Dati.CodiceAz, Dati.IdFrontespizio, progressivo, (int)moduloG));
            if (caricaH)
                ValoriH = Dati.PrimaRiga(Dati.Esegui(connessione, "SELECT AU001001 FROM H WHERE CodiceAz=? AND ID=? AND PROGRESSIVO=? AND MODULO=?", Dati.CodiceAz, Dati.IdFrontespizio, progressivo, (int)moduloH));
            // One connection serves both queries and is closed after them.
            connessione.Close();
        }

        private void RiempiCampiGH()
        {
            // Writes all three boxes from the kept arrays, so the section that was not reloaded
            // shows its earlier values again.
            txtDB001284.Text = ValoriG[0];
            txtDB001478.Text = ValoriG[1];
            txtAU001001.Text = ValoriH[0];
        }

        private void chkQuadroG_CheckedChanged(object sender, EventArgs e)
        {
            fraQuadroG.Enabled = chkQuadroG.Checked;
        }

        private void chkQuadroH_CheckedChanged(object sender, EventArgs e)
        {
            fraQuadroH.Enabled = chkQuadroH.Checked;
        }

        private void udNModuliG_ValueChanged(object sender, EventArgs e)
        {
            SvuotaCampiGH(true, false);
            // Only G is read; with the H flag false, ValoriH keeps its previous row and the 0
            // module is ignored.
            RiempiDatiHG(ProgressivoCU, false, 0L, true, udNModuliG.Value);
            RiempiCampiGH();
        }

        private void udNModuliH_ValueChanged(object sender, EventArgs e)
        {
            SvuotaCampiGH(false, true);
            // The flags mirror udNModuliG_ValueChanged: here H is reloaded with its count and G gets 0.
            RiempiDatiHG(ProgressivoCU, true, udNModuliH.Value, false, 0L);
            RiempiCampiGH();
        }

        private void optTipoInvio_2_CheckedChanged(object sender, EventArgs e)
        {
            if (optTipoInvio_2.Checked)
            {
                chkQuadroG.Checked = false;
                chkQuadroG.Enabled = false;
                // Called directly because setting Checked to false raises no event when it was
                // already false, yet the frame must still be disabled; the handler ignores its
                // null arguments.
                chkQuadroG_CheckedChanged(null, null);
                chkQuadroH.Checked = false;
                chkQuadroH.Enabled = false;
                chkQuadroH_CheckedChanged(null, null);
            }
            else
            {
                chkQuadroG.Enabled = true;
                // Unlocking leaves the boxes unticked, so these calls just match each frame to its
                // current check state.
                chkQuadroG_CheckedChanged(null, null);
                chkQuadroH.Enabled = true;
                chkQuadroH_CheckedChanged(null, null);
            }
        }

        private void cmdHelpAnnotazioni_Click(object sender, EventArgs e)
        {
            // Prepares the search form with this key and an empty second argument, then shows it
            // modally; no result is read back here.
            My.MyProject.Forms.frmRicerca.CostruisciRicerca("_TCANNOTAZIONI", "");
            My.MyProject.Forms.frmRicerca.ShowDialog();
        }

        private void txtDB001284_Click(object sender, EventArgs e)
        {
        }

        private void txtDB001478_Click(object sender, EventArgs e)
        {
        }
    }
}
