/*
 * Shows a fixed dialog for choosing issued or received invoices and a quarter, preselecting the
 * quarter that holds the previous month. Ok stores both choices in shared basModulo fields, sets
 * the OK result and closes the form.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Janus.Windows.EditControls;
using Microsoft.VisualBasic;

namespace Esterometro2022
{
	public class frmPeriodo : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;

		public frmPeriodo()
		{
			Load += frmPeriodo_Load;
			InitializeComponent();
			// Must follow InitializeComponent, which creates cmbPeriodo.
			RiempiComboPeriodo();
		}

		private void RiempiComboPeriodo()
		{
			try
			{
				cmbPeriodo.Items.Clear();
				cmbPeriodo.Items.Add("I trimestre", 1);
				cmbPeriodo.Items.Add("II trimestre", 2);
				cmbPeriodo.Items.Add("III trimestre", 3);
				cmbPeriodo.Items.Add("IV trimestre", 4);
				// Previous month's number: in May it is 4, giving quarter 2; in January it is 0,
				// so the default branch picks quarter 4.
				int Mese = DateAndTime.Month(DateAndTime.Now) - 1;
				int PeriodoSel = 1;
				switch (Mese)
				{
					case 1:
					case 2:
					case 3:
						{
							PeriodoSel = 1;
							break;
						}

					case 4:
					case 5:
					case 6:
						{
							PeriodoSel = 2;
							break;
						}

					case 7:
					case 8:
					case 9:
						{
							PeriodoSel = 3;
							break;
						}

					default:
						{
							PeriodoSel = 4;
							break;
						}
				}

				cmbPeriodo.SelectedValue = PeriodoSel;
			}
			catch (Exception)
			{
			}
		}

		private void frmPeriodo_Load(object sender, EventArgs e)
		{
		}

		private void cmdOk_Click(object sender, EventArgs e)
		{
			// Stores the displayed label, such as "II trimestre", not its value; Elenco stays "V"
			// unless the received option is checked.
			basModulo.Periodo = cmbPeriodo.Text;
			basModulo.Elenco = "V";
			if (optElencoV.Checked)
				basModulo.Elenco = "V";
			if (optElencoA.Checked)
				basModulo.Elenco = "A";
			DialogResult = DialogResult.OK;
			Close();
			this.Dispose();
		}

		private void grpElenco_Click(object sender, EventArgs e)
		{
		}

		[DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			try
			{
				// base.Dispose still runs if disposing components throws.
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
			var resources = new System.ComponentModel.ComponentResourceManager(typeof(frmPeriodo));
			cmbPeriodo = new UIComboBox();
			cmdOk = new UIButton();
			cmdOk.Click += new EventHandler(cmdOk_Click);
			optElencoV = new UIRadioButton();
			optElencoA = new UIRadioButton();
			grpElenco = new UIGroupBox();
			grpElenco.Click += new EventHandler(grpElenco_Click);
			grpPeriodo = new UIGroupBox();
			((System.ComponentModel.ISupportInitialize)grpElenco).BeginInit();
			grpElenco.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)grpPeriodo).BeginInit();
			grpPeriodo.SuspendLayout();
			SuspendLayout();
			// 
			// cmbPeriodo
			// 
			cmbPeriodo.ComboStyle = Janus.Windows.EditControls.ComboStyle.DropDownList;
			cmbPeriodo.Location = new Point(6, 19);
			cmbPeriodo.Name = "cmbPeriodo";
			cmbPeriodo.Size = new Size(194, 20);
			cmbPeriodo.TabIndex = 2;
			cmbPeriodo.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007;
			// 
			// cmdOk
			// 
			cmdOk.Location = new Point(132, 126);
			cmdOk.Name = "cmdOk";
			cmdOk.Size = new Size(93, 23);
			cmdOk.TabIndex = 2;
			cmdOk.Text = "&Ok";
			cmdOk.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007;
			// 
			// optElencoV
			// 
			optElencoV.AutoSize = true;
			optElencoV.Checked = true;
			optElencoV.Location = new Point(6, 19);
			optElencoV.Name = "optElencoV";
			optElencoV.Size = new Size(93, 17);
			optElencoV.TabIndex = 0;
			optElencoV.TabStop = true;
			optElencoV.Text = "Fatture emesse";
			optElencoV.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007;
			// 
			// optElencoA
			// 
			optElencoA.AutoSize = true;
			optElencoA.Location = new Point(105, 18);
			optElencoA.Name = "optElencoA";
			optElencoA.Size = new Size(95, 17);
			optElencoA.TabIndex = 1;
			optElencoA.Text = "Fatture ricevute";
			optElencoA.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007;
			// 
			// grpElenco
			// 
			grpElenco.Controls.Add(optElencoV);
			grpElenco.Controls.Add(optElencoA);
			grpElenco.Location = new Point(12, 12);
			grpElenco.Name = "grpElenco";
			grpElenco.Size = new Size(213, 48);
			grpElenco.TabIndex = 0;
			grpElenco.Text = "Tipo elenco";
			grpElenco.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003;
			// 
			// grpPeriodo
			// 
			grpPeriodo.Controls.Add(cmbPeriodo);
			grpPeriodo.Location = new Point(12, 66);
			grpPeriodo.Name = "grpPeriodo";
			grpPeriodo.Size = new Size(213, 49);
			grpPeriodo.TabIndex = 1;
			grpPeriodo.Text = "Periodo";
			grpPeriodo.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003;
			// 
			// frmPeriodo
			// 
			AutoScaleDimensions = new SizeF(6f, 13f);
			AutoScaleMode = AutoScaleMode.Font;
			BackColor = Color.White;
			ClientSize = new Size(243, 161);
			Controls.Add(grpPeriodo);
			Controls.Add(grpElenco);
			Controls.Add(cmdOk);
			FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			Icon = (Icon)resources.GetObject("$this.Icon");
			MaximizeBox = false;
			MinimizeBox = false;
			Name = "frmPeriodo";
			StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			Text = "Seleziona elenco e periodo";
			((System.ComponentModel.ISupportInitialize)grpElenco).EndInit();
			grpElenco.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)grpPeriodo).EndInit();
			grpPeriodo.ResumeLayout(false);
			ResumeLayout(false);
		}

		internal virtual UIComboBox cmbPeriodo { get; set; }

		internal virtual UIButton cmdOk { get; set; }

		internal virtual UIRadioButton optElencoV { get; set; }

		internal virtual UIRadioButton optElencoA { get; set; }

		internal virtual UIGroupBox grpElenco { get; set; }

		internal virtual UIGroupBox grpPeriodo { get; set; }
	}
}
