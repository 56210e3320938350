/*
 * Runs a cascading used-vehicle quote search: choosing a category fills brands, a brand fills
 * models, a model fills trims, and a trim fills the registration periods that have a non-zero
 * quote. Each combo is filled in the same order as its Recordset, so the selected index plus one
 * positions that Recordset on the matching row, and the next loader reads that row. Changing any
 * level clears every level below it. Values picked along the way build up in one Valutazione,
 * which Avanti completes with the quote and the km adjustment and passes to QuotazioneForm.
 */
namespace it.priradex.pda.Tordavik.QuotazioniUsato
{
	using System;
	using System.Drawing;
	using System.Collections;
	using System.ComponentModel;
	using System.Windows.Forms;
	using InTheHand.AdoceNet;
	using it.priradex.pda.data;
	using it.priradex.pda.utils;

	public class FindForm : System.Windows.Forms.Form 
	{
		private System.Windows.Forms.ComboBox cmbMarca;
		private System.Windows.Forms.ComboBox cmbModello;
		private System.Windows.Forms.ComboBox cmbAll;
		private System.Windows.Forms.TextBox txtKm;
		private System.Windows.Forms.Button btnCalcola;
		private System.Windows.Forms.Button btnBack;
		private Connection conn;
		private Recordset rsMar,rsMod,rsAll,rsQuotaz,rsDatiUsato;
		private System.Windows.Forms.ComboBox cmbAnnoImm;
		private System.Windows.Forms.MainMenu swInputPanel;
		private System.Windows.Forms.Label lblKm;
		private System.Windows.Forms.Label lbAnno;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Panel pnlGreen;
		private System.Windows.Forms.PictureBox pbInfocar;
		private System.Windows.Forms.Label lblCategoria;
		private System.Windows.Forms.ComboBox cmbCategoria;
		/// <summary>
		/// Shared scratch text for the SQL being built; each loader overwrites it before opening
		/// its Recordset.
		/// </summary>
		private string codInfocar,query;
		private Valutazione valut;
		/// <summary>
		/// Maps each period description shown in cmbAnnoImm to the index of its column in rsQuotaz,
		/// so the chosen text can be turned back into a price column.
		/// </summary>
		private Hashtable AnniAttivi;
		private QuotazioneForm quotazioneForm;

		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(FindForm));
			this.cmbMarca = new System.Windows.Forms.ComboBox();
			this.cmbModello = new System.Windows.Forms.ComboBox();
			this.cmbAll = new System.Windows.Forms.ComboBox();
			this.cmbAnnoImm = new System.Windows.Forms.ComboBox();
			this.txtKm = new System.Windows.Forms.TextBox();
			this.btnBack = new System.Windows.Forms.Button();
			this.btnCalcola = new System.Windows.Forms.Button();
			this.swInputPanel = new System.Windows.Forms.MainMenu();
			this.pnlGreen = new System.Windows.Forms.Panel();
			this.label3 = new System.Windows.Forms.Label();
			this.lblKm = new System.Windows.Forms.Label();
			this.lbAnno = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.cmbCategoria = new System.Windows.Forms.ComboBox();
			this.lblCategoria = new System.Windows.Forms.Label();
			this.pbInfocar = new System.Windows.Forms.PictureBox();
			this.cmbMarca.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
			this.cmbMarca.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbMarca.Location = new System.Drawing.Point(1, 141);
			this.cmbMarca.Size = new System.Drawing.Size(110, 22);
			this.cmbMarca.SelectedIndexChanged += new System.EventHandler(this.cmbMarca_SelectedIndexChanged);
			this.cmbModello.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
			this.cmbModello.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbModello.Location = new System.Drawing.Point(118, 61);
			this.cmbModello.Size = new System.Drawing.Size(120, 22);
			this.cmbModello.SelectedIndexChanged += new System.EventHandler(this.cmbModello_SelectedIndexChanged);
			this.cmbAll.Font = new System.Drawing.Font("Arial", 7.912088F, System.Drawing.FontStyle.Regular);
			this.cmbAll.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbAll.Location = new System.Drawing.Point(1, 180);
			this.cmbAll.Size = new System.Drawing.Size(237, 21);
			this.cmbAll.SelectedIndexChanged += new System.EventHandler(this.cmbAll_SelectedIndexChanged);
			this.cmbAnnoImm.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
			this.cmbAnnoImm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbAnnoImm.Location = new System.Drawing.Point(1, 219);
			this.cmbAnnoImm.Size = new System.Drawing.Size(143, 22);
			this.cmbAnnoImm.SelectedIndexChanged += new System.EventHandler(this.cmbAnnoImm_SelectedIndexChanged);
			this.txtKm.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
			this.txtKm.Location = new System.Drawing.Point(156, 219);
			this.txtKm.Size = new System.Drawing.Size(80, 20);
			this.txtKm.Text = "";
			this.txtKm.LostFocus += new System.EventHandler(this.txtKm_LostFocus);
			this.txtKm.GotFocus += new System.EventHandler(this.txtKm_GotFocus);
			this.btnBack.Location = new System.Drawing.Point(5, 280);
			this.btnBack.Size = new System.Drawing.Size(110, 32);
			this.btnBack.Text = "Torna";
			this.btnBack.Click += new System.EventHandler(this.btnBack_Click);
			this.btnCalcola.Location = new System.Drawing.Point(125, 280);
			this.btnCalcola.Size = new System.Drawing.Size(110, 32);
			this.btnCalcola.Text = "Avanti";
			this.btnCalcola.Click += new System.EventHandler(this.btnCalcola_Click);
			this.pnlGreen.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(50)), ((System.Byte)(180)), ((System.Byte)(90)));
			this.pnlGreen.Controls.Add(this.cmbModello);
			this.pnlGreen.Controls.Add(this.label3);
			this.pnlGreen.Controls.Add(this.lblKm);
			this.pnlGreen.Controls.Add(this.lbAnno);
			this.pnlGreen.Controls.Add(this.label2);
			this.pnlGreen.Controls.Add(this.label4);
			this.pnlGreen.Controls.Add(this.cmbCategoria);
			this.pnlGreen.Controls.Add(this.lblCategoria);
			this.pnlGreen.Location = new System.Drawing.Point(0, 80);
			this.pnlGreen.Size = new System.Drawing.Size(256, 172);
			this.label3.ForeColor = System.Drawing.Color.White;
			this.label3.Location = new System.Drawing.Point(118, 46);
			this.label3.Size = new System.Drawing.Size(200, 16);
			this.label3.Text = "Modello";
			this.lblKm.ForeColor = System.Drawing.Color.White;
			this.lblKm.Location = new System.Drawing.Point(158, 124);
			this.lblKm.Size = new System.Drawing.Size(79, 16);
			this.lblKm.Text = "Km Percorsi";
			this.lbAnno.ForeColor = System.Drawing.Color.White;
			this.lbAnno.Location = new System.Drawing.Point(3, 124);
			this.lbAnno.Size = new System.Drawing.Size(157, 16);
			this.lbAnno.Text = "Periodo Immatricolazione";
			this.label2.ForeColor = System.Drawing.Color.White;
			this.label2.Location = new System.Drawing.Point(3, 85);
			this.label2.Size = new System.Drawing.Size(200, 16);
			this.label2.Text = "Allestimento (mm/aa)";
			this.label4.ForeColor = System.Drawing.Color.White;
			this.label4.Location = new System.Drawing.Point(3, 46);
			this.label4.Size = new System.Drawing.Size(200, 16);
			this.label4.Text = "Marca";
			this.cmbCategoria.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
			this.cmbCategoria.Items.Add("TUTTE");
			this.cmbCategoria.Items.Add("AUTO E FUORISTRADA");
			this.cmbCategoria.Items.Add("VEICOLI COMMERCIALI LEGGERI");
			this.cmbCategoria.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbCategoria.Location = new System.Drawing.Point(1, 21);
			this.cmbCategoria.Size = new System.Drawing.Size(237, 22);
			this.cmbCategoria.SelectedIndexChanged += new System.EventHandler(this.cmbCategoria_SelectedIndexChanged);
			this.lblCategoria.ForeColor = System.Drawing.Color.White;
			this.lblCategoria.Location = new System.Drawing.Point(3, 5);
			this.lblCategoria.Size = new System.Drawing.Size(200, 16);
			this.lblCategoria.Text = "Categoria";
			this.pbInfocar.Image = ((System.Drawing.Image)(resources.GetObject("pbInfocar.Image")));
			this.pbInfocar.Location = new System.Drawing.Point(72, 37);
			this.pbInfocar.Size = new System.Drawing.Size(88, 33);
			this.pbInfocar.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.BackColor = System.Drawing.Color.Navy;
			this.ClientSize = new System.Drawing.Size(240, 320);
			this.ControlBox = false;
			this.Controls.Add(this.pbInfocar);
			this.Controls.Add(this.btnCalcola);
			this.Controls.Add(this.btnBack);
			this.Controls.Add(this.txtKm);
			this.Controls.Add(this.cmbAnnoImm);
			this.Controls.Add(this.cmbAll);
			this.Controls.Add(this.cmbMarca);
			this.Controls.Add(this.pnlGreen);
			this.Location = new System.Drawing.Point(0, -26);
			this.Menu = this.swInputPanel;
			this.Text = "Ricerca";
			this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
			this.Closing += new System.ComponentModel.CancelEventHandler(this.FindForm_Closing);
			this.Load += new System.EventHandler(this.FindForm_Load);
		}

		#region Costruttori

		public FindForm()
		{
			InitializeComponent();
			Cursor.Current = Cursors.Default;
			// The connection is opened once here and shared by every Recordset the form opens.
			conn = Dbutil.GetConnection(QuotazioniUsatoApp.DBNAME);
			// Coefficients and periods are loaded before Load runs, because Load fills the brand
			// list and later steps read period descriptions and km figures from Quotazione4R.
			Quotazione4R.caricaCoefficienti();
			Quotazione4R.caricaPeriodi();
		}

		#endregion

		#region Eventi

		private void FindForm_Load(object sender, System.EventArgs e)
		{
			PInvoke.SipShowIM(false);
			initializeRecordSet();
			valut = new Valutazione();
			// Setting SelectedIndex to the value it already has raises no change event, so in that
			// case the handler is called directly; either way the brand list is loaded exactly
			// once. This must come after the Recordsets and valut exist, since the handler uses
			// them.
			if(cmbCategoria.SelectedIndex==0)
				cmbCategoria_SelectedIndexChanged(null,null);
			else
				cmbCategoria.SelectedIndex=0;
			cmbMarca.Focus();
		}

		private void FindForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// Each of the five Recordsets is closed if open and then disposed.
			CloseRecordset(rsQuotaz);
			CloseRecordset(rsMar);
			CloseRecordset(rsMod);
			CloseRecordset(rsAll);
			CloseRecordset(rsDatiUsato);
		}

		protected override void Dispose( bool disposing )
		{
			base.Dispose( disposing );
		}

		#endregion

		#region Metodi

		private void initializeRecordSet()
		{
			rsMar = new Recordset();
			rsMod = new Recordset();
			rsAll = new Recordset();
			rsQuotaz = new Recordset();
			rsDatiUsato = new Recordset();
		}

		/// <summary>
		/// Closing an open Recordset first lets each loader reopen the same object with a new
		/// query; an already closed one is left as is.
		/// </summary>
		private void refreshRecordset(Recordset _rs)
		{
			if(_rs.State==ObjectState.adStateOpen)
				_rs.Close();
		}

		private void CloseRecordset(Recordset rs)
		{
			if(rs!=null)
			{
				if(rs.State==ObjectState.adStateOpen)
					rs.Close();
				rs.Dispose();
			}

		}

		private void caricaMarche(int idcategoria)
		{
			
			query = QuotazioniUsatoApp.QRY_MARCHE;
			// idcategoria is the cmbCategoria index: 0 (TUTTE) adds no filter, 1 filters for cars
			// and off-road, 2 for light commercial vehicles.
			if(idcategoria==1)
				query = query + " WHERE " + QuotazioniUsatoApp.WHERE_AF;
			else if(idcategoria==2)
					query = query + " WHERE " + QuotazioniUsatoApp.WHERE_VC;
			refreshRecordset(rsMar);
			rsMar.Open(query,conn,LockType.adLockReadOnly);
			while(!rsMar.EOF)
			{
				cmbMarca.Items.Add(rsMar.Fields["sDESMAR"].Value.ToString());
				rsMar.MoveNext();
			}
		}

		private void caricaModelli(int idcategoria)
		{
			// Reads the brand key from the current rsMar row, so the caller must first position
			// rsMar on the selected brand.
			query = QuotazioniUsatoApp.QRY_MODELLI + rsMar.Fields["pkCODMAR"].Value;
			if(idcategoria==1)
				query = query + " AND " + QuotazioniUsatoApp.WHERE_AF;
			else if(idcategoria==2)
				query = query + " AND " + QuotazioniUsatoApp.WHERE_VC;
			refreshRecordset(rsMod);
			rsMod.Open(query,conn,LockType.adLockReadOnly);
			while(!rsMod.EOF)
			{
				// Display text drops everything from the first run of three spaces; the trimmed
				// text is only shown, while valut.Modello takes the full value from rsMod.
				cmbModello.Items.Add(resizeModello(rsMod.Fields["sDESMOD"].Value.ToString()));
				rsMod.MoveNext();
			}
			valut.Marca = rsMar.Fields["sDESMAR"].Value.ToString();
		}
	
		private void caricaAllestimenti(int idcategoria)
		{
			query = QuotazioniUsatoApp.QRY_ALLESTIMENTI + rsMod.Fields["pkCODMOD"].Value;
			if(idcategoria==1)
				query = query + " AND (sCATEGO='" + Quotazione4R.CAT_AUTOVETTURE + "' OR sCATEGO='" + Quotazione4R.CAT_FUORISTRADA + "')";
			else if(idcategoria==2)
				query = query + " AND sCATEGO='" + Quotazione4R.CAT_VEICOLICOMMERCIALI + "'";
			refreshRecordset(rsAll);
			rsAll.Open(query,conn,LockType.adLockReadOnly);
			while(!rsAll.EOF)
			{
				// Each item reads "description (start>end)"; with inizio "200305" and fine
				// "200512", appendProduzione gives "05/03>12/05".
				cmbAll.Items.Add(rsAll.Fields["sDESALL"].Value.ToString() + " (" + appendProduzione(rsAll.Fields["lINIVEN"].Value.ToString(),rsAll.Fields["lFINPRO"].Value.ToString())+ ")");
				rsAll.MoveNext();
			}
			valut.Modello = rsMod.Fields["sDESMOD"].Value.ToString();
		}

		private void caricaQuotazione()
		{
			codInfocar = rsAll.Fields["pkAAMMINFOCAR"].Value.ToString();
			refreshRecordset(rsQuotaz);
			// Single quotes in the code are doubled so the value stays inside the SQL string
			// literal.
			rsQuotaz.Open(QuotazioniUsatoApp.QRY_QUOTAZ + "'" + codInfocar.Replace("'","''") + "'",conn,LockType.adLockReadOnly);
			// With no quote row, a message is shown and the period list stays empty, but valut is
			// still filled from the trim row below.
			if(rsQuotaz.Count>0)
				loadCmbAnno(rsQuotaz.Fields);
			else
				MessageBox.Show("L'allestimento selezionato ha una quotazione di valore nullo");
			valut.CodiceInfocar = TextUtil.SwapCodiceInfocar(codInfocar);
			valut.Allestimento = cmbAll.SelectedItem.ToString();
			valut.FineProduzione = rsAll.Fields["lFINPRO"].Value.ToString();
			// Only the first character of the category code is kept; EnableKm and later checks
			// test this character.
			valut.Categoria = rsAll.Fields["sCATEGO"].Value.ToString()[0];
		}

		private void caricaDatiUsato()
		{
			refreshRecordset(rsDatiUsato);
			rsDatiUsato.Open(QuotazioniUsatoApp.QRY_DATI + "'" + codInfocar.Replace("'","''") + "'",conn,LockType.adLockReadOnly);
			if(!rsDatiUsato.EOF)
			{
				int km_annui = int.Parse(rsDatiUsato.Fields["lKM_ANNUI"].ToString());
				// The yearly km from the data row are converted by Quotazione4R into theoretical
				// total km for the chosen period; btnCalcola later compares the user's km with
				// this value.
				km_annui = Quotazione4R.KmTeoriciTotaliSemplificato(km_annui,cmbAnnoImm.SelectedItem.ToString());
				txtKm.Text = TextUtil.testoADestra(km_annui.ToString());
				valut.KmTeorici = km_annui;
				valut.SpeseGest = double.Parse(rsDatiUsato.Fields["lSPESEGEST"].Value.ToString());
			}
		}

		private void caricaDatiUsatoComm()
		{
			Cursor.Current = Cursors.WaitCursor;
			refreshRecordset(rsDatiUsato);
			// Commercial vehicles get no km figures, only the management costs.
			rsDatiUsato.Open(QuotazioniUsatoApp.QRY_DATI + "'" + codInfocar.Replace("'","''") + "'",conn,LockType.adLockReadOnly);
			if(!rsDatiUsato.EOF)
				valut.SpeseGest = double.Parse(rsDatiUsato.Fields["lSPESEGEST"].Value.ToString());
			Cursor.Current = Cursors.Default;

		}

		private void loadCmbAnno(FieldCollection fc)
		{
			AnniAttivi = new Hashtable();
			for(int i=0;i<fc.Count;i++)
			{
				// A column whose value is "0" has no quote, so its period is not offered. Column i
				// maps to period i+1: if column 0 is "0" and column 1 is not, the first item is
				// period 2's description, stored with index 1.
				if(!fc[i].ToString().Equals("0"))
				{
					cmbAnnoImm.Items.Add(Quotazione4R.getDescPeriodo(i+1));
					AnniAttivi.Add(Quotazione4R.getDescPeriodo(i+1),i);
				}
			}
		}

		private double findQuotazione()
		{
			// The displayed period text is looked up in AnniAttivi to get the column index, and
			// that rsQuotaz column is parsed as the price.
			return double.Parse(rsQuotaz.Fields[(int)AnniAttivi[cmbAnnoImm.Text]].ToString());
		}

		private string resizeModello(string modello)
		{
			int fine = modello.IndexOf("   ");
			if(fine<0)
				return modello;
			return modello.Substring(0,fine);
		}

		private string resizeAllestimento(string all, string mod)
		{
			if(all.StartsWith(mod))
				return all.Remove(0,mod.Length+1);
			else
				return all;
		}
		
		private string appendProduzione(string inizio, string fine)
		{
			// Characters 4-5 and 2-3 give month and year: "200305" becomes "05/03>". An end value
			// shorter than two characters counts as open, giving "05/03> ".
			string dtinizio=inizio.Substring(4,2) + "/" + inizio.Substring(2,2) + ">";
			if(fine.Length<2)
				return dtinizio + " ";
			else
				return dtinizio + fine.Substring(4,2) + "/" + fine.Substring(2,2);
			
		}

		private void EnableKm()
		{
			// Km entry is turned off for commercial vehicles, since their valuation does not use
			// km. This runs even with no trim selected, using the category kept from the last one.
			if(Quotazione4R.isVCommerciale(valut.Categoria))
			{
				txtKm.Enabled = false;
				txtKm.ReadOnly = !txtKm.Enabled;
			}
			else
			{
				txtKm.Enabled = true;
				txtKm.ReadOnly = !txtKm.Enabled;
			}
		}

		private bool checkKmReali(string tocheck)
		{
			// Returns true for an empty string and false at the first non-digit, so "12.5" fails.
			for(int i=0;i<tocheck.Length;i++)
				if(!char.IsNumber(tocheck[i]))
					return false;
			return true;
		}


		#endregion

		#region Eventi interfaccia

		private void cmbCategoria_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			query = "";
			cmbMarca.Items.Clear();
			cmbModello.Items.Clear();
			cmbAll.Items.Clear();
			cmbAnnoImm.Items.Clear();
			txtKm.Text="";
			caricaMarche(cmbCategoria.SelectedIndex);
		}

		private void cmbMarca_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			cmbModello.Items.Clear();
			cmbAll.Items.Clear();
			cmbAnnoImm.Items.Clear();
			txtKm.Text="";
			if(cmbMarca.SelectedIndex!=-1)
			{
				// ADO positions start at 1, while combo indexes start at 0.
				rsMar.AbsolutePosition = cmbMarca.SelectedIndex+1;
				caricaModelli(cmbCategoria.SelectedIndex);
			}
		}

		private void cmbModello_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;
			cmbAll.Items.Clear();
			cmbAnnoImm.Items.Clear();
			txtKm.Text="";
			if(cmbModello.SelectedIndex!=-1)
			{
				rsMod.AbsolutePosition = cmbModello.SelectedIndex+1;
				caricaAllestimenti(cmbCategoria.SelectedIndex);
			}
			Cursor.Current = Cursors.Default;
			cmbAll.Focus();
		}

		private void cmbAll_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;
			cmbAnnoImm.Items.Clear();
			txtKm.Text="";
			if(cmbAll.SelectedIndex!=-1)
			{
				rsAll.AbsolutePosition = cmbAll.SelectedIndex+1;
				caricaQuotazione();
			}
			EnableKm();
			Cursor.Current = Cursors.Default;
			cmbAnnoImm.Focus();
		}

		private void cmbAnnoImm_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			txtKm.Text="";
			// Theoretical km are loaded only for non-commercial vehicles; commercial ones get
			// their data when Avanti is pressed.
			if(cmbAnnoImm.SelectedIndex!=-1 && !Quotazione4R.isVCommerciale(valut.Categoria))
			caricaDatiUsato();
		}

		private void txtKm_GotFocus(object sender, System.EventArgs e)
		{
			// Trims the text and puts the caret at the end so the user can keep typing, then shows
			// the numeric input panel.
			txtKm.Text=txtKm.Text.Trim();
			txtKm.SelectionStart=txtKm.Text.Length;
			PInvoke.ShowNumericSip();
		}

		private void txtKm_LostFocus(object sender, System.EventArgs e)
		{
			if(checkKmReali(txtKm.Text))
			{
				// An empty field is turned into "0" before being formatted for display.
				if(txtKm.Text.Length==0)
					txtKm.Text="0";
				txtKm.Text = TextUtil.testoADestra(txtKm.Text);
			}
			else
				MessageBox.Show("Il valore inserito nel campo Km non è valido","Errore",MessageBoxButtons.OK,MessageBoxIcon.Exclamation,MessageBoxDefaultButton.Button1);
		}

		private void btnBack_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		private void btnCalcola_Click(object sender, System.EventArgs e)
		{

			// Needs a chosen period and a km field that, once trimmed, is empty or all digits;
			// otherwise only the warning is shown.
			if(cmbAnnoImm.SelectedIndex!=-1 && checkKmReali(txtKm.Text.Trim()))
			{
				// The price comes from the rsQuotaz column for the chosen period.
				valut.Quotazione = findQuotazione();
				valut.PrimaImm = cmbAnnoImm.Text;
				if(Quotazione4R.isVCommerciale(valut.Categoria))
					caricaDatiUsatoComm();
				else
				{
					// The theoretical km must already have been set by choosing the period, since
					// the adjustment compares real km with it. An empty box counts as 0 km, as
					// leaving it does.
					valut.KmReali = txtKm.Text.Trim().Length == 0 ? 0 : int.Parse(txtKm.Text.Trim());
					valut.IncidenzaKm = Quotazione4R.calcolaIncidenzaKm(valut.KmReali,valut.KmTeorici,valut.Quotazione);
				}
				quotazioneForm = new QuotazioneForm(valut);
				// The result form is modal; it is disposed after it closes and a new one is
				// created on every click.
				quotazioneForm.ShowDialog();
				quotazioneForm.Dispose();
			}
			else
				MessageBox.Show("Dati per il calcolo incompleti o errati","Attenzione",MessageBoxButtons.OK,MessageBoxIcon.Hand,MessageBoxDefaultButton.Button1);
		}


		#endregion

	}
}
