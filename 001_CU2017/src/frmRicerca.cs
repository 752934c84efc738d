using System.Windows.Forms;

namespace CU2017
{
    /// <summary>
    /// A lookup dialog: the rows of one table, listed in a grid.
    /// </summary>
    public class frmRicerca : Form
    {
        private readonly DataGridView dgvRicerca = new DataGridView
        {
            Name = "dgvRicerca",
            Dock = DockStyle.Fill,
            ReadOnly = true,
            AllowUserToAddRows = false,
            SelectionMode = DataGridViewSelectionMode.FullRowSelect
        };

        public frmRicerca()
        {
            Name = "frmRicerca";
            ClientSize = new System.Drawing.Size(480, 300);
            Controls.Add(dgvRicerca);
        }

        /// <summary>
        /// Reads the rows of tabella, with filtro, a condition on its columns written by the
        /// calling code, as the WHERE clause when it is not empty.
        /// </summary>
        public void CostruisciRicerca(string tabella, string filtro)
        {
            ADODB.Connection connessione = Dati.ApriConnessione();
            dgvRicerca.DataSource = Dati.Tabella(Dati.Esegui(connessione, "SELECT * FROM " + tabella + (filtro == "" ? "" : " WHERE " + filtro)));
            connessione.Close();
            Text = "Ricerca: " + tabella;
        }
    }
}
