/*
 * Shows the recipients stored in table D for the current company code and frontispiece ID in a
 * grid. It opens a frmCU window for the selected recipient's PROGRESSIVO, and asks for
 * confirmation before the form closes. On load, rows come from a connection opened by Dati, which
 * is closed once the table is built, and the table is added to dsD before the grid is bound to it.
 */
using System;
using System.Windows.Forms;
using System.Data;
using System.Data.OleDb;

namespace CU2017
{
    public partial class frmModello : System.Windows.Forms.Form
    {
        /// <summary>
        /// When true, closing the form shows a Yes/No prompt; the constructor sets it to true.
        /// </summary>
        private bool ControllaUscita;
        private bool InviaFile;
        private bool ControlloFormaleScrittoLog;
        private OleDbDataAdapter daD, daG1, daG2, daG3, daH;
        private DataSet dsD, dsG1, dsG2, dsG3, dsH;

        //Il form overrides sostituisce il metodo Dispose per pulire l'elenco dei componenti.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                // Runs in finally so the base form is disposed even if disposing components
                // throws.
                base.Dispose(disposing);
            }
        }

        #region Constructor
        public frmModello()
        {
            Load += frmModello_Load;
            FormClosing += frmModello_FormClosing;
            ControllaUscita = true;
            InviaFile = false;
            ControlloFormaleScrittoLog = false;
            daD = new OleDbDataAdapter();
            dsD = new DataSet();
            daG1 = new OleDbDataAdapter();
            dsG1 = new DataSet();
            daG2 = new OleDbDataAdapter();
            dsG2 = new DataSet();
            daG3 = new OleDbDataAdapter();
            dsG3 = new DataSet();
            daH = new OleDbDataAdapter();
            dsH = new DataSet();
            //Chiamata richiesta da Progettazione Windows Form.
            InitializeComponent();
        }

        #endregion

        /// <summary>
        /// Lists the recipients (table D) of the declaration in the settings. OleDb has no
        /// provider here, so the rows come through ADODB into dsD's table.
        /// </summary>
        private void frmModello_Load(object sender, EventArgs e)
        {
            ADODB.Connection connessione = Dati.ApriConnessione();
            // The two ? parameters are positional, filled in order by CodiceAz and IdFrontespizio,
            // and rows are sorted by ascending PROGRESSIVO.
            DataTable destinatari = Dati.Tabella(Dati.Esegui(connessione, "SELECT PROGRESSIVO, CF, COGNOME, NOME FROM D WHERE CodiceAz=? AND ID=? ORDER BY PROGRESSIVO", Dati.CodiceAz, Dati.IdFrontespizio));
            connessione.Close();
            destinatari.TableName = "D";
            dsD.Tables.Add(destinatari);
            dgvD.DataSource = destinatari;
        }

        private void frmModello_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Short-circuit: with ControllaUscita false no prompt appears and closing goes ahead;
            // answering No cancels it.
            if (ControllaUscita && MessageBox.Show("Uscire dal programma?", Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
            {
                e.Cancel = true;
            }
        }

        private void cmdApriCU_Click(object sender, EventArgs e)
        {
            // With no current row, such as an empty grid, the click does nothing.
            if (dgvD.CurrentRow == null) return;
            var cu = new frmCU();
            // Convert.ToInt64 throws if the cell holds DBNull.
            cu.ApriCU(Convert.ToInt64(dgvD.CurrentRow.Cells["PROGRESSIVO"].Value));
            // Passing this makes the form the owner of the modeless frmCU window.
            cu.Show(this);
        }
    }
}
