/*
 * Shows one used-vehicle valuation held in a Valutazione: a description line, the quote, the km
 * adjustment, the expenses amount and the resulting total, each formatted with "0,000" and passed
 * through TextUtil.testoADestra. Load fills the fields, forces the expenses checkbox on and
 * computes the total. Each click on the checkbox writes its state into the valuation and
 * recomputes. Salva opens a detail dialog on the same valuation, and Torna closes the form.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.WindowsCE.Forms;
using it.priradex.pda.utils;
using it.priradex.pda.data;

namespace it.priradex.pda.Tordavik.QuotazioniUsato
{
	public class QuotazioneForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Panel pnlGreen;
		private System.Windows.Forms.Button btnBack;
		private System.Windows.Forms.Label lblSpeGest;
		private System.Windows.Forms.Label lblVarKm;
		private System.Windows.Forms.Label lblPrezzo;
		private System.Windows.Forms.Label lblAuto;
		private System.Windows.Forms.Label lblTotale;
		private System.Windows.Forms.TextBox tbQuotazione;
		private System.Windows.Forms.TextBox tbVarKm;
		private System.Windows.Forms.TextBox tbSpese;
		private System.Windows.Forms.Button btnSalva;
		private System.Windows.Forms.TextBox tbTotale;
		private System.Windows.Forms.CheckBox cbSpese;
		private System.Windows.Forms.PictureBox pbInfocar;
		private System.Windows.Forms.Label lblTitolo;
		/// <summary>
		/// The one valuation this form reads and changes; its SpeseChecked flag is set here, and
		/// the same object is handed to DettaglioForm.
		/// </summary>
		private Valutazione valut;
		public QuotazioneForm(Valutazione _valutazione)
		{
			valut = _valutazione;
			InitializeComponent();
		}
		protected override void Dispose( bool disposing )
		{
			base.Dispose( disposing );
		}
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(QuotazioneForm));

			this.pnlGreen = new System.Windows.Forms.Panel();
			this.cbSpese = new System.Windows.Forms.CheckBox();
			this.tbQuotazione = new System.Windows.Forms.TextBox();
			this.lblPrezzo = new System.Windows.Forms.Label();
			this.lblAuto = new System.Windows.Forms.Label();
			this.tbVarKm = new System.Windows.Forms.TextBox();
			this.tbSpese = new System.Windows.Forms.TextBox();
			this.tbTotale = new System.Windows.Forms.TextBox();
			this.lblSpeGest = new System.Windows.Forms.Label();
			this.lblVarKm = new System.Windows.Forms.Label();
			this.lblTotale = new System.Windows.Forms.Label();
			this.lblTitolo = new System.Windows.Forms.Label();
			this.btnSalva = new System.Windows.Forms.Button();
			this.btnBack = new System.Windows.Forms.Button();
			this.pbInfocar = new System.Windows.Forms.PictureBox();
			// 
			// pnlGreen
			// 
			this.pnlGreen.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(50)), ((System.Byte)(180)), ((System.Byte)(90)));
			this.pnlGreen.Controls.Add(this.cbSpese);
			this.pnlGreen.Controls.Add(this.tbQuotazione);
			this.pnlGreen.Controls.Add(this.lblPrezzo);
			this.pnlGreen.Controls.Add(this.lblAuto);
			this.pnlGreen.Controls.Add(this.tbVarKm);
			this.pnlGreen.Controls.Add(this.tbSpese);
			this.pnlGreen.Controls.Add(this.tbTotale);
			this.pnlGreen.Controls.Add(this.lblSpeGest);
			this.pnlGreen.Controls.Add(this.lblVarKm);
			this.pnlGreen.Controls.Add(this.lblTotale);
			this.pnlGreen.Location = new System.Drawing.Point(-11, 78);
			this.pnlGreen.Size = new System.Drawing.Size(256, 160);
			// 
			// cbSpese
			// 
			this.cbSpese.Checked = true;
			this.cbSpese.CheckState = System.Windows.Forms.CheckState.Checked;
			this.cbSpese.Font = new System.Drawing.Font("Microsoft Sans Serif", 15.82418F, System.Drawing.FontStyle.Regular);
			this.cbSpese.Location = new System.Drawing.Point(152, 102);
			this.cbSpese.Size = new System.Drawing.Size(16, 16);
			this.cbSpese.Click += new System.EventHandler(this.cbSpese_CheckStateChanged);
			// 
			// tbQuotazione
			// 
			this.tbQuotazione.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
			this.tbQuotazione.Location = new System.Drawing.Point(176, 51);
			this.tbQuotazione.Size = new System.Drawing.Size(72, 20);
			this.tbQuotazione.Text = "";
			// 
			// lblPrezzo
			// 
			this.lblPrezzo.ForeColor = System.Drawing.Color.White;
			this.lblPrezzo.Location = new System.Drawing.Point(14, 52);
			this.lblPrezzo.Size = new System.Drawing.Size(232, 16);
			this.lblPrezzo.Text = "Quotazione Quattroruote";
			// 
			// lblAuto
			// 
			this.lblAuto.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.703297F, System.Drawing.FontStyle.Bold);
			this.lblAuto.ForeColor = System.Drawing.Color.White;
			this.lblAuto.Location = new System.Drawing.Point(14, 6);
			this.lblAuto.Size = new System.Drawing.Size(230, 48);
			this.lblAuto.Text = "-- descrizione auto --";
			// 
			// tbVarKm
			// 
			this.tbVarKm.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
			this.tbVarKm.Location = new System.Drawing.Point(176, 75);
			this.tbVarKm.Size = new System.Drawing.Size(72, 20);
			this.tbVarKm.Text = "";
			// 
			// tbSpese
			// 
			this.tbSpese.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
			this.tbSpese.Location = new System.Drawing.Point(176, 99);
			this.tbSpese.Size = new System.Drawing.Size(72, 20);
			this.tbSpese.Text = "";
			// 
			// tbTotale
			// 
			this.tbTotale.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
			this.tbTotale.Location = new System.Drawing.Point(176, 130);
			this.tbTotale.Size = new System.Drawing.Size(72, 20);
			this.tbTotale.Text = "";
			// 
			// lblSpeGest
			// 
			this.lblSpeGest.ForeColor = System.Drawing.Color.White;
			this.lblSpeGest.Location = new System.Drawing.Point(14, 101);
			this.lblSpeGest.Size = new System.Drawing.Size(232, 16);
			this.lblSpeGest.Text = "Importo ";
			// 
			// lblVarKm
			// 
			this.lblVarKm.ForeColor = System.Drawing.Color.White;
			this.lblVarKm.Location = new System.Drawing.Point(14, 76);
			this.lblVarKm.Size = new System.Drawing.Size(232, 16);
			this.lblVarKm.Text = "Variazione chilometrica";
			// 
			// lblTotale
			// 
			this.lblTotale.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.703297F, System.Drawing.FontStyle.Bold);
			this.lblTotale.ForeColor = System.Drawing.Color.White;
			this.lblTotale.Location = new System.Drawing.Point(14, 132);
			this.lblTotale.Size = new System.Drawing.Size(232, 16);
			this.lblTotale.Text = "Quotazione personalizzata";
			// 
			// lblTitolo
			// 
			this.lblTitolo.Font = new System.Drawing.Font("Arial", 10.28572F, System.Drawing.FontStyle.Bold);
			this.lblTitolo.ForeColor = System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(255)), ((System.Byte)(128)));
			this.lblTitolo.Location = new System.Drawing.Point(3, 56);
			this.lblTitolo.Size = new System.Drawing.Size(221, 16);
			this.lblTitolo.Text = "RISULTATO DELLA RICERCA";
			// 
			// btnSalva
			// 
			this.btnSalva.Location = new System.Drawing.Point(125, 280);
			this.btnSalva.Size = new System.Drawing.Size(110, 32);
			this.btnSalva.Text = "Salva";
			this.btnSalva.Click += new System.EventHandler(this.btnSalva_Click);
			// 
			// btnBack
			// 
			this.btnBack.Location = new System.Drawing.Point(5, 280);
			this.btnBack.Size = new System.Drawing.Size(110, 32);
			this.btnBack.Text = "Torna";
			this.btnBack.Click += new System.EventHandler(this.btnBack_Click);
			// 
			// pbInfocar
			// 
			this.pbInfocar.Image = ((System.Drawing.Bitmap)(resources.GetObject("pbInfocar.Image")));
			this.pbInfocar.Location = new System.Drawing.Point(72, 11);
			this.pbInfocar.Size = new System.Drawing.Size(88, 33);
			this.pbInfocar.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			// 
			// QuotazioneForm
			// 
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.BackColor = System.Drawing.Color.Navy;
			this.ClientSize = new System.Drawing.Size(240, 320);
			this.ControlBox = false;
			this.Controls.Add(this.pbInfocar);
			this.Controls.Add(this.btnSalva);
			this.Controls.Add(this.btnBack);
			this.Controls.Add(this.pnlGreen);
			this.Controls.Add(this.lblTitolo);
			this.Text = "QuotazioneForm";
			this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
			this.Load += new System.EventHandler(this.QuotazioneForm_Load);

		}
		/// <summary>
		/// Fills the labels and amounts when the form opens.
		/// </summary>
		private void QuotazioneForm_Load(object sender, System.EventArgs e)
		{
			lblAuto.Text = "[" + valut.CodiceInfocar + "] " + valut.Marca + " "+  valut.Modello + " " + valut.Allestimento;
			lblSpeGest.Text += valut.DescSpese;
			// "0,000" groups thousands and pads to at least four digits, so 850 shows as 0,850.
			tbQuotazione.Text = TextUtil.testoADestra(valut.Quotazione.ToString("0,000"));
			// Every opening starts with expenses included, whatever SpeseChecked held before.
			enableSpese(true);
			// Called directly so the expenses and the total are shown before any click.
			cbSpese_CheckStateChanged(null,null);
			validateKm();
		}
		private void btnBack_Click(object sender, System.EventArgs e)
		{
			Close();
		}
		private void btnSalva_Click(object sender, System.EventArgs e)
		{
			// ShowDialog is modal, so this form waits until the dialog closes; using then disposes
			// it.
			using (DettaglioForm dettaglio = new DettaglioForm(valut))
				dettaglio.ShowDialog();
		}
		/// <summary>
		/// Wired to Click. enableSpese stores the flag in valut before calcolaTotale reads it.
		/// </summary>
		private void cbSpese_CheckStateChanged(object sender, System.EventArgs e)
		{
			if (!cbSpese.Checked)
				enableSpese(false);
			else
				enableSpese(true);
			tbSpese.Text	= TextUtil.testoADestra(valut.SpeseGest.ToString("0,000"));
			tbTotale.Text	= TextUtil.testoADestra(valut.calcolaTotale().ToString("0,000"));
		}
		private void enableSpese(bool haveSpese)
		{
			valut.SpeseChecked = haveSpese;
			cbSpese.Checked = haveSpese;
		}
		private void validateKm()
		{
			// Commercial vehicles get no km adjustment. The field is locked and left empty.
			if (Quotazione4R.isVCommerciale(valut.Categoria))
			{
				// Disabling it and making it read-only together keep the empty field from taking
				// input.
				tbVarKm.Enabled = false;
				tbVarKm.ReadOnly = true;
			}
			else
				tbVarKm.Text	= TextUtil.testoADestra(valut.IncidenzaKm.ToString("0,000"));
		}
	}
}
