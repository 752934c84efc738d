/*
 * Drives the program's forms end to end, as a user would, through their named controls. Each
 * test's constructor builds a fresh SQLite database in a new temporary folder, makes that folder
 * current and shows frmModello; Dispose then gets rid of every form the test left open. Tests run
 * one at a time because each one changes the process's current folder and shares
 * Application.OpenForms. The seeded rows give each assertion a traceable source: two recipients
 * with ID 1 and one with ID 2, two G and two H modules for the first recipient, and two annotation
 * codes.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Data.Sqlite;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace CU2017.Tests
{
    /// <summary>
    /// The forms as the program joins them, on a database CU2017.db made from the schema in a
    /// folder of its own, which becomes the current folder (the settings name CU2017.db, AZ01, 1).
    /// </summary>
    public class FormTests : IDisposable
    {
        private readonly frmModello modello;

        public FormTests()
        {
            // A folder of its own for each test, so every test starts from a new CU2017.db.
            string cartella = Path.Combine(Path.GetTempPath(), "cu2017-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(cartella);
            // The schema comes from the test's output folder, which stays the same when the
            // current folder changes on the next line.
            string schema = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CU2017.sql"));
            // The program's connection setting names CU2017.db without a folder, so SQLite
            // resolves it against the current folder; this line is what points the forms at this
            // test's database.
            Environment.CurrentDirectory = cartella;
            // Needed here because this connection is made before any ADODB Connection, whose
            // static constructor would otherwise do the same setup.
            SQLitePCL.Batteries.Init();
            // Without pooling, disposing this connection releases the file before the forms open
            // it.
            using (var db = new SqliteConnection("Data Source=CU2017.db;Pooling=False"))
            {
                db.Open();
                Esegui(db, schema);
                Esegui(db, "INSERT INTO D (CodiceAz, ID, PROGRESSIVO, COGNOME) VALUES (@p0, @p1, @p2, @p3)", "AZ01", 1, 1, "VERDI");
                Esegui(db, "INSERT INTO D (CodiceAz, ID, PROGRESSIVO, COGNOME) VALUES (@p0, @p1, @p2, @p3)", "AZ01", 1, 2, "BIANCHI");
                // NERI has ID 2, so it must not appear in frmModello's grid.
                Esegui(db, "INSERT INTO D (CodiceAz, ID, PROGRESSIVO, COGNOME) VALUES (@p0, @p1, @p2, @p3)", "AZ01", 2, 1, "NERI");
                // Modules 1 and 2 of G for the recipient with PROGRESSIVO 1; there is no module 3,
                // so choosing it must empty the fields.
                Esegui(db, "INSERT INTO G1 (CodiceAz, ID, PROGRESSIVO, MODULO, DB001284, DB001478) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", "AZ01", 1, 1, 1, "1500.5", "77");
                Esegui(db, "INSERT INTO G1 (CodiceAz, ID, PROGRESSIVO, MODULO, DB001284, DB001478) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", "AZ01", 1, 1, 2, "200", "88");
                Esegui(db, "INSERT INTO H (CodiceAz, ID, PROGRESSIVO, MODULO, AU001001) VALUES (@p0, @p1, @p2, @p3, @p4)", "AZ01", 1, 1, 1, "CFPERC1");
                Esegui(db, "INSERT INTO H (CodiceAz, ID, PROGRESSIVO, MODULO, AU001001) VALUES (@p0, @p1, @p2, @p3, @p4)", "AZ01", 1, 1, 2, "CFPERC2");
                // Two rows in one statement; the lookup test expects their descriptions in this
                // order.
                Esegui(db, "INSERT INTO _TCANNOTAZIONI (CODICE, DESCRIZIONE) VALUES (@p0, @p1), (@p2, @p3)", "AA", "Redditi esenti", "AB", "Compensi arretrati");
            }
            // Created only once the data is in place, and shown modelessly so that the constructor
            // returns.
            modello = new frmModello();
            modello.Show();
        }

        public void Dispose()
        {
            // ToList copies the list first, because disposing a form removes it from
            // Application.OpenForms while the list is being walked.
            foreach (Form aperto in Application.OpenForms.Cast<Form>().ToList())
                aperto.Dispose();
        }

        private static void Esegui(SqliteConnection db, string sql, params object[] valori)
        {
            using (SqliteCommand comando = db.CreateCommand())
            {
                comando.CommandText = sql;
                for (int i = 0; i < valori.Length; i++)
                    comando.Parameters.AddWithValue("@p" + i, valori[i]);
                comando.ExecuteNonQuery();
            }
        }

        private static T Controllo<T>(Form form, string nome) where T : Control
        {
            // Find also searches nested containers such as the group boxes; Single fails the test
            // if a name is missing or used twice.
            return (T)form.Controls.Find(nome, true).Single();
        }

        /// <summary>Chooses the recipient in row riga of frmModello and opens its CU.</summary>
        private frmCU ApriCU(int riga)
        {
            DataGridView griglia = Controllo<DataGridView>(modello, "dgvD");
            // With full-row selection, the current cell fixes the row that cmdApriCU opens.
            griglia.CurrentCell = griglia.Rows[riga].Cells[0];
            Controllo<Button>(modello, "cmdApriCU").PerformClick();
            // The newest frmCU in OpenForms is the one this click opened.
            return Application.OpenForms.OfType<frmCU>().Last();
        }

        [Fact]
        public void frmModelloElencaIPercipientiDellaDichiarazione()
        {
            DataGridView griglia = Controllo<DataGridView>(modello, "dgvD");

            // Only the ID 1 recipients, in PROGRESSIVO order: VERDI, then BIANCHI.
            Assert.Equal(new object[] { "VERDI", "BIANCHI" }, griglia.Rows.Cast<DataGridViewRow>().Select(r => r.Cells["COGNOME"].Value));
        }

        [Fact]
        public void IlNumeroDelModuloGRicaricaSoloICampiG()
        {
            frmCU cu = ApriCU(0);
            Assert.Equal("1500.5", Controllo<TextBox>(cu, "txtDB001284").Text);

            // Module 2 reloads both G fields from the second G1 row, while H keeps module 1's
            // value.
            Controllo<NumericUpDown>(cu, "udNModuliG").Value = 2;
            Assert.Equal("200", Controllo<TextBox>(cu, "txtDB001284").Text);
            Assert.Equal("88", Controllo<TextBox>(cu, "txtDB001478").Text);
            Assert.Equal("CFPERC1", Controllo<TextBox>(cu, "txtAU001001").Text);

            // Module 3 has no G1 row, so the field is emptied instead of keeping module 2's value.
            Controllo<NumericUpDown>(cu, "udNModuliG").Value = 3;
            Assert.Equal("", Controllo<TextBox>(cu, "txtDB001284").Text);
        }

        [Fact]
        public void IlNumeroDelModuloHRicaricaSoloICampiH()
        {
            frmCU cu = ApriCU(0);

            Controllo<NumericUpDown>(cu, "udNModuliH").Value = 2;
            Assert.Equal("CFPERC2", Controllo<TextBox>(cu, "txtAU001001").Text);
            Assert.Equal("1500.5", Controllo<TextBox>(cu, "txtDB001284").Text);

            // Module 3 has no H row, so the field is emptied.
            Controllo<NumericUpDown>(cu, "udNModuliH").Value = 3;
            Assert.Equal("", Controllo<TextBox>(cu, "txtAU001001").Text);
        }

        [Fact]
        public void IlTipoInvio2EscludeIQuadriGEdHELAltroLiRiabilita()
        {
            frmCU cu = ApriCU(1);

            // Tipo invio 2 must clear and lock both quadri and their frames.
            Controllo<RadioButton>(cu, "optTipoInvio_2").Checked = true;
            foreach (string quadro in new[] { "G", "H" })
            {
                Assert.False(Controllo<CheckBox>(cu, "chkQuadro" + quadro).Checked);
                Assert.False(Controllo<CheckBox>(cu, "chkQuadro" + quadro).Enabled);
                Assert.False(Controllo<GroupBox>(cu, "fraQuadro" + quadro).Enabled);
            }

            // Going back re-enables the check boxes; the test checks each box again before it
            // expects that box's frame to be enabled.
            Controllo<RadioButton>(cu, "optTipoInvio_1").Checked = true;
            foreach (string quadro in new[] { "G", "H" })
            {
                Assert.True(Controllo<CheckBox>(cu, "chkQuadro" + quadro).Enabled);
                Controllo<CheckBox>(cu, "chkQuadro" + quadro).Checked = true;
                Assert.True(Controllo<GroupBox>(cu, "fraQuadro" + quadro).Enabled);
            }
        }

        [Fact]
        public void IlPulsanteAnnotazioniElencaLeRigheDiTCANNOTAZIONI()
        {
            frmCU cu = ApriCU(0);
            object[] descrizioni = null;
            // The click returns only once the lookup dialog closes, so this Windows Forms timer,
            // ticking on the UI thread during that wait, reads the grid and closes the dialog.
            var attesa = new Timer { Interval = 200 };
            attesa.Tick += (s, e) =>
            {
                // Visible skips a frmRicerca that exists but is not shown yet; a tick that finds
                // none just waits 200 ms for the next.
                frmRicerca ricerca = Application.OpenForms.OfType<frmRicerca>().FirstOrDefault(f => f.Visible);
                if (ricerca == null) return;
                attesa.Stop();
                descrizioni = Controllo<DataGridView>(ricerca, "dgvRicerca").Rows.Cast<DataGridViewRow>().Select(r => r.Cells["DESCRIZIONE"].Value).ToArray();
                ricerca.Close();
            };
            attesa.Start();

            Controllo<Button>(cu, "cmdHelpAnnotazioni").PerformClick();

            // A null here means the dialog never became visible while the click ran.
            Assert.Equal(new object[] { "Redditi esenti", "Compensi arretrati" }, descrizioni);
        }
    }
}
