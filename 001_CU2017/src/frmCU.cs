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
        private long ProgressivoCU;

        /// <summary>
        /// Clear the G fields, reload them for the new module count, and only then refill the
        /// controls. Otherwise values from the old count would stay on screen. The H side is left
        /// alone.
        /// </summary>
        private void udNModuliG_ValueChanged(object sender, EventArgs e)
        {
            SvuotaCampiGH(true, false);
            RiempiDatiHG(ProgressivoCU, false, 0L, true, udNModuliG.Value);
            RiempiCampiGH();
        }

        private void udNModuliH_ValueChanged(object sender, EventArgs e)
        {
            SvuotaCampiGH(false, true);
            // The flag order mirrors line 22: here H is reloaded with its count and G gets 0.
            RiempiDatiHG(ProgressivoCU, true, udNModuliH.Value, false, 0L);
            RiempiCampiGH();
        }

        private void optTipoInvio_2_CheckedChanged(object sender, EventArgs e)
        {
            if (optTipoInvio_2.Checked)
            {
                chkQuadroG.Checked = false;
                chkQuadroG.Enabled = false;
                // Calling the handler directly with null arguments makes its logic run even when
                // Checked was already false, so no CheckedChanged event fires. The handler must
                // therefore not read sender or e.
                chkQuadroG_CheckedChanged(null, null);
                chkQuadroH.Checked = false;
                chkQuadroH.Enabled = false;
                chkQuadroH_CheckedChanged(null, null);
            }
            else
            {
                chkQuadroG.Enabled = true;
                chkQuadroG_CheckedChanged(null, null);
                chkQuadroH.Enabled = true;
                chkQuadroH_CheckedChanged(null, null);
            }
        }

        private void cmdHelpAnnotazioni_Click(object sender, EventArgs e)
        {
            // Build the lookup on annotation codes before showing it modally.
            My.MyProject.Forms.frmRicerca.CortruisciRicerca("_TCANNOTAZIONI", "");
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
