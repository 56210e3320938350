/*
 * Start screen of the stock program. On load it reuses or opens the stock database connection,
 * shows the export date and fills the make list. Choosing a make, model or trim clears every list
 * below it and fills the next one from a query built with the chosen text. The chosen plate opens
 * DetailForm, and disposing the form also disposes the shared database helper.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using InTheHand.AdoceNet;
using it.priradex.pda.utils;

namespace it.priradex.pda.Tordavik.StockUsato
{
	/// <summary>
	/// Schermata iniziale: marca > modello > allestimento > auto in stock (targa) > dettaglio.
	/// </summary>
	public class MainForm : Form
	{
		private System.Windows.Forms.Panel pnlTitolo;
		private System.Windows.Forms.Label lblTitolo;
		private System.Windows.Forms.Label lblData;
		private System.Windows.Forms.Label lblMarca;
		private System.Windows.Forms.Label lblModello;
		private System.Windows.Forms.Label lblAllestimento;
		private System.Windows.Forms.Label lblTarga;
		private System.Windows.Forms.ComboBox cmbMarca;
		private System.Windows.Forms.ComboBox cmbModello;
		private System.Windows.Forms.ComboBox cmbAllestimento;
		private System.Windows.Forms.ListBox lstTarga;
		private System.Windows.Forms.Button btnEsci;
		private System.Windows.Forms.Button btnDettaglio;

		public MainForm()
		{
			InitializeComponent();
		}

		protected override void Dispose(bool disposing)
		{
			Dbutil.getInstance().Dispose();
			base.Dispose(disposing);
		}

		#region Codice generato da Progettazione Windows Form
		private void InitializeComponent()
		{
			this.pnlTitolo = new System.Windows.Forms.Panel();
			this.lblTitolo = new System.Windows.Forms.Label();
			this.lblData = new System.Windows.Forms.Label();
			this.lblMarca = new System.Windows.Forms.Label();
			this.lblModello = new System.Windows.Forms.Label();
			this.lblAllestimento = new System.Windows.Forms.Label();
			this.lblTarga = new System.Windows.Forms.Label();
			this.cmbMarca = new System.Windows.Forms.ComboBox();
			this.cmbModello = new System.Windows.Forms.ComboBox();
			this.cmbAllestimento = new System.Windows.Forms.ComboBox();
			this.lstTarga = new System.Windows.Forms.ListBox();
			this.btnEsci = new System.Windows.Forms.Button();
			this.btnDettaglio = new System.Windows.Forms.Button();
			// 
			// pnlTitolo
			// 
			this.pnlTitolo.BackColor = System.Drawing.Color.Navy;
			this.pnlTitolo.Controls.Add(this.lblTitolo);
			this.pnlTitolo.Size = new System.Drawing.Size(240, 35);
			// 
			// lblTitolo
			// 
			this.lblTitolo.Font = new System.Drawing.Font("Arial", 10.28572F, System.Drawing.FontStyle.Bold);
			this.lblTitolo.ForeColor = System.Drawing.Color.FromArgb(255, 255, 192);
			this.lblTitolo.Location = new System.Drawing.Point(8, 11);
			this.lblTitolo.Size = new System.Drawing.Size(200, 18);
			this.lblTitolo.Text = "STOCK USATO";
			// 
			// lblData
			// 
			this.lblData.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
			this.lblData.ForeColor = System.Drawing.Color.White;
			this.lblData.Location = new System.Drawing.Point(8, 40);
			this.lblData.Size = new System.Drawing.Size(224, 16);
			// 
			// lblMarca
			// 
			this.lblMarca.ForeColor = System.Drawing.Color.White;
			this.lblMarca.Location = new System.Drawing.Point(5, 62);
			this.lblMarca.Size = new System.Drawing.Size(230, 16);
			this.lblMarca.Text = "Marca";
			// 
			// cmbMarca
			// 
			this.cmbMarca.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbMarca.Location = new System.Drawing.Point(5, 78);
			this.cmbMarca.Size = new System.Drawing.Size(230, 22);
			this.cmbMarca.SelectedIndexChanged += new System.EventHandler(this.cmbMarca_SelectedIndexChanged);
			// 
			// lblModello
			// 
			this.lblModello.ForeColor = System.Drawing.Color.White;
			this.lblModello.Location = new System.Drawing.Point(5, 104);
			this.lblModello.Size = new System.Drawing.Size(230, 16);
			this.lblModello.Text = "Modello";
			// 
			// cmbModello
			// 
			this.cmbModello.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbModello.Location = new System.Drawing.Point(5, 120);
			this.cmbModello.Size = new System.Drawing.Size(230, 22);
			this.cmbModello.SelectedIndexChanged += new System.EventHandler(this.cmbModello_SelectedIndexChanged);
			// 
			// lblAllestimento
			// 
			this.lblAllestimento.ForeColor = System.Drawing.Color.White;
			this.lblAllestimento.Location = new System.Drawing.Point(5, 146);
			this.lblAllestimento.Size = new System.Drawing.Size(230, 16);
			this.lblAllestimento.Text = "Allestimento";
			// 
			// cmbAllestimento
			// 
			this.cmbAllestimento.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbAllestimento.Location = new System.Drawing.Point(5, 162);
			this.cmbAllestimento.Size = new System.Drawing.Size(230, 22);
			this.cmbAllestimento.SelectedIndexChanged += new System.EventHandler(this.cmbAllestimento_SelectedIndexChanged);
			// 
			// lblTarga
			// 
			this.lblTarga.ForeColor = System.Drawing.Color.White;
			this.lblTarga.Location = new System.Drawing.Point(5, 188);
			this.lblTarga.Size = new System.Drawing.Size(230, 16);
			this.lblTarga.Text = "Targa";
			// 
			// lstTarga
			// 
			this.lstTarga.BackColor = System.Drawing.Color.White;
			this.lstTarga.Location = new System.Drawing.Point(5, 204);
			this.lstTarga.Size = new System.Drawing.Size(230, 66);
			// 
			// btnEsci
			// 
			this.btnEsci.Location = new System.Drawing.Point(5, 277);
			this.btnEsci.Size = new System.Drawing.Size(110, 32);
			this.btnEsci.Text = "Esci";
			this.btnEsci.Click += new System.EventHandler(this.btnEsci_Click);
			// 
			// btnDettaglio
			// 
			this.btnDettaglio.Location = new System.Drawing.Point(125, 277);
			this.btnDettaglio.Size = new System.Drawing.Size(110, 32);
			this.btnDettaglio.Text = "Dettaglio";
			this.btnDettaglio.Click += new System.EventHandler(this.btnDettaglio_Click);
			// 
			// MainForm
			// 
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.BackColor = System.Drawing.Color.Navy;
			this.ClientSize = new System.Drawing.Size(240, 320);
			this.ControlBox = false;
			this.Controls.Add(this.pnlTitolo);
			this.Controls.Add(this.lblData);
			this.Controls.Add(this.lblMarca);
			this.Controls.Add(this.cmbMarca);
			this.Controls.Add(this.lblModello);
			this.Controls.Add(this.cmbModello);
			this.Controls.Add(this.lblAllestimento);
			this.Controls.Add(this.cmbAllestimento);
			this.Controls.Add(this.lblTarga);
			this.Controls.Add(this.lstTarga);
			this.Controls.Add(this.btnEsci);
			this.Controls.Add(this.btnDettaglio);
			this.Text = "Stock Usato";
			this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
			this.Load += new System.EventHandler(this.MainForm_Load);
		}
		#endregion

		private void MainForm_Load(object sender, System.EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;
			// Main lascia aperta la connessione dopo un'importazione; senza UTRA.TXT non ne apre.
			if (Dbutil.GetConnection(StockUsatoApp.DbName) == null && !StockUsatoApp.DataPath.Equals(""))
				Dbutil.getInstance().AddConnection(StockUsatoApp.DbName, StockUsatoApp.DataPath + StockUsatoApp.DbFileName);
			// If no connection exists at this point, the make list is never filled, so every later
			// list stays empty.
			if (Dbutil.GetConnection(StockUsatoApp.DbName) == null)
				lblData.Text = "Database non presente";
			else
			{
				lblData.Text = "Dati al: " + Dbutil.ExportDateFormatD(StockUsatoApp.DbName);
				caricaElenco(cmbMarca.Items, StockUsatoApp.sqlmarca, "marca");
			}
			Cursor.Current = Cursors.Default;
		}

		/// <summary>
		/// Il valore tra apici, con gli apici raddoppiati
		/// </summary>
		private static string apex(string valore)
		{
			// Single quotes are doubled before wrapping, so a make such as L'AUTOMOBILE stays one
			// SQL string literal.
			return TextUtil.SurroundedWithApex(valore.Replace("'", "''"));
		}

		/// <summary>
		/// Aggiunge all'elenco i valori del campo, ognuno una volta sola
		/// </summary>
		private void caricaElenco(IList elenco, string query, string campo)
		{
			Recordset rs = new Recordset();
			rs.Open(query, Dbutil.GetConnection(StockUsatoApp.DbName), LockType.ReadOnly);
			// Several rows can carry the same value, so Contains keeps only its first occurrence,
			// in the query's order.
			for (; !rs.EOF; rs.MoveNext())
			{
				string voce = rs.Fields[campo].Value.ToString();
				if (!elenco.Contains(voce))
					elenco.Add(voce);
			}
			rs.Close();
			rs.Dispose();
		}

		private void cmbMarca_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// The lower lists are cleared first, so a model, trim or plate from the previous make
			// never survives a new choice.
			cmbModello.Items.Clear();
			cmbAllestimento.Items.Clear();
			lstTarga.Items.Clear();
			if (cmbMarca.SelectedIndex != -1)
				caricaElenco(cmbModello.Items, StockUsatoApp.sqlmodello + apex(cmbMarca.Text) + " " + StockUsatoApp.sqlmodelloOrderBy, "modello");
		}

		private void cmbModello_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			cmbAllestimento.Items.Clear();
			lstTarga.Items.Clear();
			if (cmbModello.SelectedIndex != -1)
				caricaElenco(cmbAllestimento.Items, StockUsatoApp.sqlallestimento + apex(cmbModello.Text + "%") + StockUsatoApp.sqlallestimentoOrderBy, "USA_DESALL");
		}

		private void cmbAllestimento_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			lstTarga.Items.Clear();
			if (cmbAllestimento.SelectedIndex != -1)
				caricaElenco(lstTarga.Items, StockUsatoApp.sqlusato + "WHERE USA_DESMOD like " + apex(cmbModello.Text + "%")
					+ " AND USA_DESALL=" + apex(cmbAllestimento.Text) + StockUsatoApp.sqlusatoOrderBy, "sTARGA");
		}

		private void btnDettaglio_Click(object sender, System.EventArgs e)
		{
			// Dettaglio does nothing until a plate is chosen.
			if (lstTarga.SelectedIndex == -1)
				return;
			DetailForm detail = new DetailForm();
			detail.findDetail(lstTarga.SelectedItem.ToString());
			// The detail window is shown modally and disposed once it closes.
			detail.ShowDialog();
			detail.Dispose();
		}

		private void btnEsci_Click(object sender, System.EventArgs e)
		{
			Close();
		}
	}
}
