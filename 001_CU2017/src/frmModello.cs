using System.Windows.Forms;
using System.Data;
using System.Data.OleDb;

namespace CU2017
{
    public partial class frmModello : System.Windows.Forms.Form
    {

        //Il form overrides sostituisce il metodo Dispose per pulire l'elenco dei componenti.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                // The components container can be null when the designer added no components, so
                // it is checked first.
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                // Runs in finally so the base form is always disposed, even if releasing the
                // designer components throws.
                base.Dispose(disposing);
            }
        }

        #region Constructor
        public frmModello()
        {
            // Handlers are attached before InitializeComponent, so they are in place before the
            // form is first shown.
            Load += frmModello_Load;
            FormClosing += frmModello_FormClosing;
            ControllaUscita = true;
            InviaFile = false;
            ControlloFormaleScrittoLog = false;
            // Each section gets its own adapter and data set, created here so they are never null
            // when the form loads.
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
    }
}
