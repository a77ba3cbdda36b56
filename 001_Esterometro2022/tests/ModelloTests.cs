/*
 * UI tests for frmPeriodo and frmModello that run against SQLite files made by Campione.Database.
 * Modello sets the shared basModulo fields before it builds the form, because the constructor
 * reads Periodo and Elenco. The tests press the import button, read grid columns through Colonna,
 * and compare the rows, the status-bar panels and the log file line by line.
 */
using System;
using System.IO;
using System.Linq;
using ADODB;
using Microsoft.VisualBasic.CompilerServices;
using Xunit;

namespace Esterometro2022.Tests
{
    public class ModelloTests
    {
        /// <summary>
        /// As a static field this is built once, when the class is first used, and every test of
        /// the class shares the same file.
        /// </summary>
        static readonly string Parcellazione = Campione.Database("parcellazione.sql");

        static frmModello Modello(string periodo, string database)
        {
            basModulo.CodiceAz = "1";
            basModulo.DBParcellazione = database;
            basModulo.Periodo = periodo;
            // Elenco "A" makes the constructor select the purchases tab, which the import test
            // asserts.
            basModulo.Elenco = "A";
            var frm = new frmModello();
            frm.Show();
            return frm;
        }

        /// <summary>
        /// Reads one column over the rows the grid shows, so while a filter is active only the rows
        /// it keeps are returned.
        /// </summary>
        static object[] Colonna(Janus.Windows.GridEX.GridEX lista, string nome) =>
            Enumerable.Range(0, lista.RecordCount).Select(i => lista.GetRow(i).Cells[nome].Value).ToArray();

        [Fact]
        public void PeriodoOkSceglieElencoETrimestre()
        {
            var frm = new frmPeriodo();
            frm.Show();
            frm.optElencoA.Checked = true;
            // Index 1 is the second quarter, so OK must store "A" and "II trimestre" in basModulo.
            frm.cmbPeriodo.SelectedIndex = 1;
            frm.cmdOk.PerformClick();
            Assert.Equal("A", basModulo.Elenco);
            Assert.Equal("II trimestre", basModulo.Periodo);
        }

        [Fact]
        public void ImportaGliAcquistiEsteriDelTrimestre()
        {
            var frm = Modello("II trimestre", Parcellazione);
            Assert.Same(frm.tabAcquisti, frm.tabElenchi.SelectedTab);
            // An empty list of captions means the import showed no message box at all.
            Assert.Empty(Campione.ChiudendoMessaggi(() => frm.cmdImportaAcquisti.PerformClick()));

            var lista = frm.rptcListaAcquisti;
            // Three documents of the sample database are expected, in IDTESTATA order. Documents 1
            // and 3 carry faults, so the "Presenza di errori" panel must show and the progress bar
            // must be hidden again.
            Assert.Equal(new object[] { 1, 2, 3 }, Colonna(lista, "IDTESTATA"));
            Assert.Equal(new object[] { "125/P", "7", "88/P" }, Colonna(lista, "NUMERO"));
            Assert.Equal(new object[] { "", "TD04", "TD04" }, Colonna(lista, "TIPODOCUMENTO"));
            Assert.Equal(new object[] { true, false, true }, Colonna(lista, "ERRORI"));
            Assert.Equal(new object[] { 1300m, -200m, -500m }, Colonna(lista, "IMPONIBILE"));
            Assert.True(frm.stbModello.Panels["lblPresenzaDiErrori"].Visible);
            Assert.False(frm.stbModello.Panels["pgbTempo"].Visible);
            // Document 125/P is dated 28 March 2022, before the II trimestre, so it logs a date
            // fault after the missing type. Document 7 is faultless and leaves no line.
            string del = " del " + Conversions.ToString(new DateTime(2022, 3, 28)) + ": ";
            Assert.Equal(new[] {
                "Documento:  nr. 125/P" + del + "tipo documento non indicato",
                "Documento:  nr. 125/P" + del + "data fuori dal II trimestre",
                "Documento: TD04 nr. 88/P del " + Conversions.ToString(new DateTime(2022, 6, 1)) + ": rigo 1: natura non indicata senza aliquota" },
                File.ReadAllLines(basModulo.FileLog));
            frm.Close();
        }

        [Theory]
        [InlineData("I trimestre", "parcellazione.sql")]
        [InlineData("II trimestre", null)]
        public void NienteDaImportareODatabaseMancante(string periodo, string script)
        {
            // A path that does not exist makes the open fail, because the ADODB stub opens with
            // FailIfMissing. Both cases must give one box captioned "Controllo:" and an empty
            // list.
            var frm = Modello(periodo, script == null ? "/nonesiste.db" : Parcellazione);
            Assert.Equal(new[] { "Controllo:" }, Campione.ChiudendoMessaggi(() => frm.cmdImportaAcquisti.PerformClick()));
            Assert.Equal(0, frm.rptcListaAcquisti.RecordCount);
            frm.Close();
        }

        [Fact]
        public void IFiltriRestringonoLaPropriaLista()
        {
            var frm = Modello("II trimestre", Parcellazione);
            Campione.ChiudendoMessaggi(() => frm.cmdImportaAcquisti.PerformClick());
            // These two added rows are the ones later counted in the sales list.
            frm.AggiungiRiga(false, false, false, true);
            frm.AggiungiRiga(false, false, false, true);

            // The check box switches the filter on only for the purchases grid, while the sales
            // grid keeps FilterMode.None.
            frm.chkAttivaFiltroAcquisti.Checked = true;
            Assert.Equal(Janus.Windows.GridEX.FilterMode.Automatic, frm.rptcListaAcquisti.FilterMode);
            Assert.Equal(Janus.Windows.GridEX.FilterRowButtonStyle.ConditionOperatorDropDown, frm.rptcListaAcquisti.FilterRowButtonStyle);
            Assert.Equal(Janus.Windows.GridEX.FilterMode.None, frm.rptcListaVendite.FilterMode);
            frm.chkAttivaFiltroAcquisti.Checked = false;
            Assert.Equal(Janus.Windows.GridEX.FilterRowButtonStyle.NoFilter, frm.rptcListaAcquisti.FilterRowButtonStyle);

            // "sarl" must match "Dupont Conseil SARL", so the filter ignores case and matches part
            // of the name.
            frm.txtFiltroAcquisti.Text = "sarl";
            Assert.Equal(new object[] { "Dupont Conseil SARL" }, Colonna(frm.rptcListaAcquisti, "DENOMINAZIONE"));
            Assert.Equal(2, frm.rptcListaVendite.RecordCount);
            // Text holding [, % and ' must simply match no row and must not throw.
            frm.txtFiltroVendite.Text = "[x%'";
            Assert.Equal(0, frm.rptcListaVendite.RecordCount);
            // Clearing the text brings back all three imported rows.
            frm.txtFiltroAcquisti.Text = "";
            Assert.Equal(3, frm.rptcListaAcquisti.RecordCount);
            frm.Close();
        }

        [Fact]
        public void ISezionaliVengonoDalProprioDatabase()
        {
            basModulo.CodiceAz = "1";
            basModulo.DBParcellazione = Parcellazione;
            // Parcellazione opens through basModulo, while fatturazione gets its own connection
            // built from fatturazione.sql.
            Assert.True(basModulo.ApriDBParcellazione());
            basModulo.BaseFatturazione = new Connection();
            basModulo.BaseFatturazione.Open("Data Source=" + Campione.Database("fatturazione.sql"));
            var frm = new frmModello();

            // Each lookup sets SezionaleFE, true when the code is found and false when it is not,
            // as the asserts that follow show.
            Assert.Equal("/P", frm.TrovaSezionaleParcellazione("1"));
            Assert.True(frm.SezionaleFE);
            Assert.Equal("/F", frm.TrovaSezionaleFatturazione("1"));
            Assert.True(frm.SezionaleFE);
            Assert.Equal("", frm.TrovaSezionaleFatturazione("2"));
            Assert.False(frm.SezionaleFE);
            // This sets SezionaleFE true again, so the next assert proves that the text "1 OR 1=1"
            // finds nothing and resets it.
            frm.TrovaSezionaleParcellazione("1");
            Assert.Equal("", frm.TrovaSezionaleParcellazione("1 OR 1=1"));
            Assert.False(frm.SezionaleFE);

            // On a database with no tables the query fails, so the method must show one box
            // captioned "Errore in TrovaSezionaleFatturazione" and return "".
            basModulo.BaseFatturazione.Open("Data Source=" + Campione.Database(""));
            string rtn = null;
            Assert.Equal(new[] { "Errore in TrovaSezionaleFatturazione" }, Campione.ChiudendoMessaggi(() => rtn = frm.TrovaSezionaleFatturazione("1")));
            Assert.Equal("", rtn);
        }
    }
}
