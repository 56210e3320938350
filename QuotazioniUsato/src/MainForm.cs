/*
 * Runs the main window of a full-screen Windows CE app. Main starts it, and the constructor
 * disables the hardware keys and builds the controls. The Load handler registers the DBNAME
 * database connection when a data path was found and shows that database's month in the version
 * label. Quotazioni opens one reused FindForm as a modal dialog, or reports a missing database.
 * Esci disposes the form, which also hides the input panel and disposes the shared Dbutil
 * instance.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.WindowsCE.Forms;
using it.priradex.pda.utils;

namespace it.priradex.pda.Tordavik.QuotazioniUsato
{
	public class MainForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.PictureBox imgInfocar;
		private System.Windows.Forms.Button btnQuotazioni;
		private System.Windows.Forms.Label lblVersion;
		private System.Windows.Forms.Button btnExit;
		private System.Windows.Forms.PictureBox pbMain;
		private System.Windows.Forms.PictureBox pictureBox1;
		private System.Windows.Forms.Button btnMetodologia;
		/// <summary>
		/// Static, so every MainForm built replaces the same StorageInfo instance.
		/// </summary>
		private static StorageInfo storage;
		/// <summary>
		/// Created on the first Quotazioni click and kept, so later clicks show the same form and
		/// keep its state.
		/// </summary>
		private FindForm findForm;
		public MainForm()
		{
			PInvoke.DisableHardwareKeys();
			//
			// Necessario per il supporto di Progettazione Windows Form
			//
			storage = new StorageInfo();
			InitializeComponent();
			// Shows the form as construction finishes, before Application.Run starts the message
			// loop.
			Show();
		}
		private static void Main()
		{
			Application.Run(new MainForm());
		}
		private void MainForm_Load(object sender, System.EventArgs e)
		{
			// Keeps the wait cursor up while the window goes full screen and the database
			// connection is opened.
			Cursor.Current = Cursors.WaitCursor;
			PInvoke.fullScreen(this);

			AddConnection();

			Cursor.Current = Cursors.Default;
		}
		protected override void Dispose( bool disposing )
		{
			PInvoke.SipShowIM(false);
			Dbutil.getInstance().Dispose();
			base.Dispose( disposing );
		}
		private void AddConnection()
		{
			// With an empty path no connection is registered, and the label keeps its "database
			// non presente" text.
			if (!QuotazioniUsatoApp.DataPath.Equals(""))
			{
				Dbutil.getInstance().AddConnection(QuotazioniUsatoApp.DBNAME, QuotazioniUsatoApp.AbsoluteDatabaseName);
				lblVersion.Text = "Edizione dati: " + Dbutil.Month(QuotazioniUsatoApp.DBNAME);
			}
		}

		#region Codice generato da Progettazione Windows Form
		/// <summary>
		/// Metodo necessario per il supporto della finestra di progettazione. Non modificare
		/// il contenuto del metodo con l'editor di codice.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(MainForm));
			this.imgInfocar = new System.Windows.Forms.PictureBox();
			this.btnQuotazioni = new System.Windows.Forms.Button();
			this.btnExit = new System.Windows.Forms.Button();
			this.lblVersion = new System.Windows.Forms.Label();
			this.pbMain = new System.Windows.Forms.PictureBox();
			this.pictureBox1 = new System.Windows.Forms.PictureBox();
			this.btnMetodologia = new System.Windows.Forms.Button();
			// 
			// imgInfocar
			// 
			this.imgInfocar.Location = new System.Drawing.Point(0, 1);
			this.imgInfocar.Size = new System.Drawing.Size(240, 208);
			// 
			// btnQuotazioni
			// 
			this.btnQuotazioni.Location = new System.Drawing.Point(125, 277);
			this.btnQuotazioni.Size = new System.Drawing.Size(110, 32);
			this.btnQuotazioni.Text = "Quotazioni";
			this.btnQuotazioni.Click += new System.EventHandler(this.btnQuotazioni_Click);
			// 
			// btnExit
			// 
			this.btnExit.Location = new System.Drawing.Point(5, 277);
			this.btnExit.Size = new System.Drawing.Size(110, 32);
			this.btnExit.Text = "Esci";
			this.btnExit.Click += new System.EventHandler(this.btnExit_Click);
			// 
			// lblVersion
			// 
			this.lblVersion.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
			this.lblVersion.ForeColor = System.Drawing.SystemColors.Window;
			this.lblVersion.Location = new System.Drawing.Point(8, 214);
			this.lblVersion.Size = new System.Drawing.Size(184, 16);
			this.lblVersion.Text = "Versione: database non presente";
			// 
			// pbMain
			// 
			this.pbMain.Image = ((System.Drawing.Bitmap)(resources.GetObject("pbMain.Image")));
			this.pbMain.Size = new System.Drawing.Size(240, 208);
			this.pbMain.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			// 
			// pictureBox1
			// 
			this.pictureBox1.Image = ((System.Drawing.Bitmap)(resources.GetObject("pictureBox1.Image")));
			this.pictureBox1.Location = new System.Drawing.Point(176, 216);
			this.pictureBox1.Size = new System.Drawing.Size(56, 56);
			this.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			// 
			// btnMetodologia
			// 
			this.btnMetodologia.Location = new System.Drawing.Point(5, 240);
			this.btnMetodologia.Size = new System.Drawing.Size(110, 32);
			this.btnMetodologia.Text = "Metodologia";
			this.btnMetodologia.Click += new System.EventHandler(this.btnMetodologia_Click);
			// 
			// MainForm
			// 
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.BackColor = System.Drawing.Color.Navy;
			this.ClientSize = new System.Drawing.Size(240, 320);
			this.ControlBox = false;
			this.Controls.Add(this.pictureBox1);
			this.Controls.Add(this.pbMain);
			this.Controls.Add(this.lblVersion);
			this.Controls.Add(this.btnExit);
			this.Controls.Add(this.btnQuotazioni);
			this.Controls.Add(this.imgInfocar);
			this.Controls.Add(this.btnMetodologia);
			this.Text = "Quotazioni Usato";
			this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
			this.Load += new System.EventHandler(this.MainForm_Load);
		}
		#endregion

		private void btnExit_Click(object sender, System.EventArgs e)
		{
			// Runs the Dispose override, so exiting also hides the input panel and releases the
			// database helper.
			Dispose();
		}

		private void btnQuotazioni_Click(object sender, System.EventArgs e)
		{
			// Checks the same empty-path condition as AddConnection, because no connection exists
			// in that case.
			if (QuotazioniUsatoApp.DataPath.Equals(""))
				MessageBox.Show("Impossibile trovare il database","Errore",MessageBoxButtons.OK,MessageBoxIcon.Error,MessageBoxDefaultButton.Button1);
			else
			{
				if (findForm==null)
					findForm = new FindForm();
				findForm.ShowDialog();
			}
		}

		private void btnMetodologia_Click(object sender, System.EventArgs e)
		{
			MessageBox.Show(QuotazioniUsatoApp.METODOLOGIA,"Metodologia",MessageBoxButtons.OK,MessageBoxIcon.None,MessageBoxDefaultButton.Button1);
		}
	}
}
