using System;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Janus.Windows.EditControls;
using Janus.Windows.GridEX;
using Janus.Windows.UI.StatusBar;

namespace Esterometro2022
{
    public partial class frmModello : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;

        public frmModello()
        {
            InitializeComponent();
            rptcListaVendite.DataSource = TabellaElenco();
            rptcListaAcquisti.DataSource = TabellaElenco();
            lblPeriodo.Text = basModulo.Periodo;
            tabElenchi.SelectedTab = basModulo.Elenco == "A" ? tabAcquisti : tabVendite;
        }

        // The rows of a list: one a document.
        private static DataTable TabellaElenco()
        {
            var tabella = new DataTable();
            tabella.Columns.AddRange(new[] { new DataColumn("IDTESTATA", typeof(int)), new DataColumn("TIPODOCUMENTO"), new DataColumn("NUMERO"),
                new DataColumn("DATA", typeof(DateTime)), new DataColumn("DATAREGISTRAZIONE", typeof(DateTime)), new DataColumn("DENOMINAZIONE"),
                new DataColumn("IDPAESE"), new DataColumn("IMPONIBILE", typeof(decimal)), new DataColumn("IMPOSTA", typeof(decimal)), new DataColumn("ERRORI", typeof(bool)) });
            return tabella;
        }

        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components is object)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            lblPeriodo = new Label();
            tabElenchi = new TabControl();
            tabVendite = new TabPage();
            tabAcquisti = new TabPage();
            chkAttivaFiltroVendite = new CheckBox();
            chkAttivaFiltroVendite.CheckedChanged += new EventHandler(chkAttivaFiltroVendite_CheckedChanged);
            txtFiltroVendite = new TextBox();
            txtFiltroVendite.TextChanged += new EventHandler(txtFiltroVendite_TextChanged);
            rptcListaVendite = new GridEX();
            chkAttivaFiltroAcquisti = new CheckBox();
            chkAttivaFiltroAcquisti.CheckedChanged += new EventHandler(chkAttivaFiltroAcquisti_CheckedChanged);
            txtFiltroAcquisti = new TextBox();
            txtFiltroAcquisti.TextChanged += new EventHandler(txtFiltroAcquisti_TextChanged);
            cmdImportaAcquisti = new UIButton();
            cmdImportaAcquisti.Click += new EventHandler(cmdImportaAcquisti_Click);
            rptcListaAcquisti = new GridEX();
            stbModello = new UIStatusBar();
            SuspendLayout();
            // 
            // lblPeriodo
            // 
            lblPeriodo.AutoSize = true;
            lblPeriodo.Font = new Font(Font, FontStyle.Bold);
            lblPeriodo.Location = new Point(12, 9);
            lblPeriodo.Name = "lblPeriodo";
            // 
            // tabElenchi
            // 
            tabElenchi.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            tabElenchi.Controls.Add(tabVendite);
            tabElenchi.Controls.Add(tabAcquisti);
            tabElenchi.Location = new Point(12, 30);
            tabElenchi.Name = "tabElenchi";
            tabElenchi.Size = new Size(796, 400);
            // 
            // tabVendite
            // 
            tabVendite.Controls.Add(chkAttivaFiltroVendite);
            tabVendite.Controls.Add(txtFiltroVendite);
            tabVendite.Controls.Add(rptcListaVendite);
            tabVendite.Name = "tabVendite";
            tabVendite.Padding = new Padding(6, 34, 6, 6);
            tabVendite.Text = "Fatture emesse";
            // 
            // tabAcquisti
            // 
            tabAcquisti.Controls.Add(chkAttivaFiltroAcquisti);
            tabAcquisti.Controls.Add(txtFiltroAcquisti);
            tabAcquisti.Controls.Add(cmdImportaAcquisti);
            tabAcquisti.Controls.Add(rptcListaAcquisti);
            tabAcquisti.Name = "tabAcquisti";
            tabAcquisti.Padding = new Padding(6, 34, 6, 6);
            tabAcquisti.Text = "Fatture ricevute";
            // 
            // chkAttivaFiltroVendite, txtFiltroVendite, rptcListaVendite
            // 
            chkAttivaFiltroVendite.Location = new Point(6, 6);
            chkAttivaFiltroVendite.Name = "chkAttivaFiltroVendite";
            chkAttivaFiltroVendite.Text = "Attiva filtro";
            txtFiltroVendite.Location = new Point(112, 6);
            txtFiltroVendite.Name = "txtFiltroVendite";
            txtFiltroVendite.Size = new Size(200, 20);
            rptcListaVendite.Dock = DockStyle.Fill;
            rptcListaVendite.Name = "rptcListaVendite";
            // 
            // chkAttivaFiltroAcquisti, txtFiltroAcquisti, cmdImportaAcquisti, rptcListaAcquisti
            // 
            chkAttivaFiltroAcquisti.Location = new Point(6, 6);
            chkAttivaFiltroAcquisti.Name = "chkAttivaFiltroAcquisti";
            chkAttivaFiltroAcquisti.Text = "Attiva filtro";
            txtFiltroAcquisti.Location = new Point(112, 6);
            txtFiltroAcquisti.Name = "txtFiltroAcquisti";
            txtFiltroAcquisti.Size = new Size(200, 20);
            cmdImportaAcquisti.Location = new Point(330, 4);
            cmdImportaAcquisti.Name = "cmdImportaAcquisti";
            cmdImportaAcquisti.Size = new Size(180, 23);
            cmdImportaAcquisti.Text = "&Importa da parcellazione";
            cmdImportaAcquisti.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007;
            rptcListaAcquisti.Dock = DockStyle.Fill;
            rptcListaAcquisti.Name = "rptcListaAcquisti";
            // 
            // stbModello
            // 
            stbModello.Name = "stbModello";
            stbModello.Panels.AddRange(new UIStatusBarPanel[] {
                new UIStatusBarPanel { Key = "pgbTempo", PanelType = StatusBarPanelType.ProgressBar, Visible = false },
                new UIStatusBarPanel { Key = "lblPresenzaDiErrori", Text = "Presenza di errori", Visible = false } });
            // 
            // frmModello
            // 
            AutoScaleDimensions = new SizeF(6f, 13f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(820, 460);
            Controls.Add(lblPeriodo);
            Controls.Add(tabElenchi);
            Controls.Add(stbModello);
            Name = "frmModello";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Esterometro 2022";
            ResumeLayout(false);
            PerformLayout();
        }

        internal virtual Label lblPeriodo { get; set; }

        internal virtual TabControl tabElenchi { get; set; }

        internal virtual TabPage tabVendite { get; set; }

        internal virtual TabPage tabAcquisti { get; set; }

        internal virtual CheckBox chkAttivaFiltroVendite { get; set; }

        internal virtual TextBox txtFiltroVendite { get; set; }

        internal virtual GridEX rptcListaVendite { get; set; }

        internal virtual CheckBox chkAttivaFiltroAcquisti { get; set; }

        internal virtual TextBox txtFiltroAcquisti { get; set; }

        internal virtual UIButton cmdImportaAcquisti { get; set; }

        internal virtual GridEX rptcListaAcquisti { get; set; }

        internal virtual UIStatusBar stbModello { get; set; }
    }
}
