/*
 * Shows a valuation's printable details with editable seller and note fields, and saves them to a
 * text file. The constructor fills the fields from the Valutazione passed in and from the shared
 * app settings. OK stores the seller in settings, asks for a file name, checks for overwrite and
 * then calls salvaFile, which writes the file and closes the form.
 */
namespace it.priradex.pda.Tordavik.QuotazioniUsato
{
  using System;
  using System.ComponentModel;
  using System.Drawing;
  using System.Windows.Forms;
  using it.priradex.pda.utils;
  using it.priradex.pda.data;
  using System.IO;

	public class DettaglioForm : Form
    {
        private Button btnOk;
        private Label lblTitolo;
        private TextBox tbNote;
        private Label lblDescrizione;
        private System.Windows.Forms.MainMenu swInputPanel;
        private Button btnBack;
        private Label lblVenditore;
        private TextBox txtVenditore;
        

        /// <summary>
        /// Set once in the constructor; btnOk_Click uses it for the default file name and salvaFile
        /// for the file body.
        /// </summary>
        private Valutazione valutazione;

        public DettaglioForm(Valutazione valut)
        {
            InitializeComponent();
            valutazione = valut;
            lblDescrizione.Text = valutazione.PrintInfo;
            txtVenditore.Text = QuotazioniUsatoApp.Settings.getValue("Venditore");
            tbNote.Text = QuotazioniUsatoApp.DEFAULT_NOTE;
            
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.btnOk = new System.Windows.Forms.Button();
            this.btnBack = new System.Windows.Forms.Button();
            this.lblTitolo = new System.Windows.Forms.Label();
            this.lblDescrizione = new System.Windows.Forms.Label();
            this.tbNote = new System.Windows.Forms.TextBox();
            this.swInputPanel = new System.Windows.Forms.MainMenu();
            this.txtVenditore = new System.Windows.Forms.TextBox();
            this.lblVenditore = new System.Windows.Forms.Label();
            // btnOk
            this.btnOk.Location = new System.Drawing.Point(125, 265);
            this.btnOk.Size = new System.Drawing.Size(110, 32);
            this.btnOk.Text = "OK";
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // btnBack
            this.btnBack.Location = new System.Drawing.Point(5, 265);
            this.btnBack.Size = new System.Drawing.Size(110, 32);
            this.btnBack.Text = "Annulla";
            this.btnBack.Click += new System.EventHandler(this.btnBack_Click);
            // lblTitolo
            this.lblTitolo.Font = new System.Drawing.Font("Arial", 10.28572F, System.Drawing.FontStyle.Bold);
            this.lblTitolo.ForeColor = System.Drawing.Color.Black;
            this.lblTitolo.Location = new System.Drawing.Point(5, 17);
            this.lblTitolo.Size = new System.Drawing.Size(200, 16);
            this.lblTitolo.Text = "SALVA QUOTAZIONE";
            // lblDescrizione
            this.lblDescrizione.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
            this.lblDescrizione.Location = new System.Drawing.Point(8, 117);
            this.lblDescrizione.Size = new System.Drawing.Size(224, 152);
            this.lblDescrizione.Text = "-- descrizione --";
            // tbNote
            this.tbNote.Location = new System.Drawing.Point(5, 76);
            this.tbNote.Multiline = true;
            this.tbNote.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.tbNote.Size = new System.Drawing.Size(227, 38);
            this.tbNote.Text = "";
            this.tbNote.GotFocus += new System.EventHandler(this.tbNote_GotFocus);
            // txtVenditore
            this.txtVenditore.BackColor = System.Drawing.SystemColors.Info;
            this.txtVenditore.Location = new System.Drawing.Point(5, 52);
            this.txtVenditore.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtVenditore.Size = new System.Drawing.Size(227, 20);
            this.txtVenditore.Text = "";
            this.txtVenditore.GotFocus += new System.EventHandler(this.txtVenditore_GotFocus);
            // lblVenditore
            this.lblVenditore.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
            this.lblVenditore.Location = new System.Drawing.Point(5, 37);
            this.lblVenditore.Size = new System.Drawing.Size(163, 19);
            this.lblVenditore.Text = "Funzionario/Concessionario";
            // DettaglioForm
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.ClientSize = new System.Drawing.Size(240, 320);
            this.ControlBox = false;
            this.Controls.Add(this.txtVenditore);
            this.Controls.Add(this.lblVenditore);
            this.Controls.Add(this.tbNote);
            this.Controls.Add(this.lblTitolo);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.btnBack);
            this.Controls.Add(this.lblDescrizione);
            this.Location = new System.Drawing.Point(0, -10);
            this.Menu = this.swInputPanel;
            this.Text = "DettaglioForm";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;

        }
        #endregion

        private void btnBack_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            // The seller is saved before the file-name dialog, so it persists even if the user
            // cancels or enters no name.
            QuotazioniUsatoApp.Settings.setValue("Venditore", txtVenditore.Text);
            QuotazioniUsatoApp.Settings.saveSettings();

            // Default name example: Marca "Fiat" and CodiceInfocar "123" give "Fiat_123.txt".
            InputBox input = new InputBox("Inserire il nome del file", "Inserire il nome del file", valutazione.Marca + "_" + valutazione.CodiceInfocar+ ".txt");
            input.Size = new Size(240, 200);
            input.Location = new Point(0, 5);
            input.ShowDialog();
            if (input.Pressed == DialogResult.OK)
            {
                string filename = input.InputText;
                // An empty name saves nothing and leaves the form open.
                if (filename != "")
                {
                    // Drops the last 5 characters of DataPath and appends the Quotazioni folder; a
                    // 20-character DataPath keeps its first 15 characters.
                    string dir = QuotazioniUsatoApp.DataPath.Substring(0, QuotazioniUsatoApp.DataPath.Length - 5) + @"Quotazioni\";
                    if (!System.IO.Directory.Exists(dir))
                        System.IO.Directory.CreateDirectory(dir);

                    // The overwrite prompt appears only when the file already exists, and its
                    // default button is No.
                    if (!System.IO.File.Exists(dir + filename) || MessageBox.Show("Il file esiste già.Sovrascrivere ?", "Salvataggio file", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2).Equals(DialogResult.Yes))
                        salvaFile(dir + filename);
                }
            }
            input.Dispose();
        }

        private void salvaFile(string absolutfilename)
        {
            using (StreamWriter sw = new StreamWriter(absolutfilename))
            {
                sw.WriteLine(QuotazioniUsatoApp.PRINT_HEADER);
                sw.WriteLine(valutazione.PrintInfo);
                // The note is skipped when it is empty or still contains the default note text.
                if (tbNote.Text.Length > 0 && tbNote.Text.IndexOf(QuotazioniUsatoApp.DEFAULT_NOTE) == -1)
                    sw.WriteLine("NOTE: " + tbNote.Text);
                sw.WriteLine(QuotazioniUsatoApp.PRINT_FOOTER);
            }
            MessageBox.Show("Salvataggio eseguito correttamente");
            // Closes the form through the cancel handler once the file is written.
            this.btnBack_Click(null, null);
        }

        private void tbNote_GotFocus(object sender, EventArgs e)
        {
            // Every focus clears the box, including any text the user typed earlier.
            tbNote.Text = "";
            PInvoke.ShowAlphaNumericSip(); //Attiva la tastiera
        }

        private void txtVenditore_GotFocus(object sender, EventArgs e)
        {
            PInvoke.ShowAlphaNumericSip(); //Attiva la tastiera
        }


	}
}
