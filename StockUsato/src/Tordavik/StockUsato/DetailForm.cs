/*
 * Shows one used car's record, looked up by plate, as a full-screen form with five tabs of text
 * boxes and a button that opens an equipment list. The text boxes stay empty until the caller runs
 * findDetail. findDetail builds the query from StockUsatoApp.sqldetail and the quoted plate, then
 * opens the recordset. If a row comes back, it keeps the equipment text and hands over to
 * setFields, which copies each column into its box and closes the recordset. Dispose releases the
 * recordset, if still open, and the equipment form.
 */
using System;
using System.Drawing; 
using System.Windows.Forms;
using InTheHand.AdoceNet;

using it.priradex.pda.utils;

namespace it.priradex.pda.Tordavik.StockUsato
{
    #region Class DetailForm 
    public class DetailForm : Form
    {
        #region System properties
        /// <summary>
        /// Created once in the constructor and reused by findDetail; setFields closes it after
        /// reading, and Dispose closes it only if it is still open.
        /// </summary>
        private Recordset _rs;        
        /// <summary>
        /// Built on the first press of the equipment button and then reused for later presses, so
        /// it is disposed here rather than after each showing.
        /// </summary>
        EquipForm formEquip;
        #endregion // System properties
    
        #region Windows properties
        #endregion // Windows properties

        #region Select properties
        string sTARGA = "";
        /// <summary>
        /// Equipment text from the found row, with each " - " turned into a line break, e.g. "ABS -
        /// Clima" becomes "ABS\r\nClima"; empty until a row is found.
        /// </summary>
        string EQUIP = "";
        #endregion // Select properties

        #region Constructor

        public DetailForm()
        {
            InitializeComponent();
            _rs = new Recordset();
        }
        #endregion // Constructor
        #region Windows code

        #region Dispose
        /// <summary>
        /// The state check keeps Close from running on a recordset that setFields has already
        /// closed.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (_rs != null)
            {
                if (_rs.State == ObjectState.adStateOpen)
                    _rs.Close();
                _rs.Dispose();
            }
            if (formEquip != null)
                formEquip.Dispose();
            base.Dispose(disposing);
        }
        #endregion // Dispose
            
        #region Component designer generated code

        private System.Windows.Forms.Button btnBack;
        private System.Windows.Forms.TabPage tabAuto;
        private System.Windows.Forms.TabPage tabStato;
        private System.Windows.Forms.TabPage tabDate;
        private System.Windows.Forms.TabPage tabEconomici;
        private System.Windows.Forms.Button btnAccessori;
        private System.Windows.Forms.Label labelInfocar;
        private System.Windows.Forms.TextBox txtCodInfocar;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox txtModello;
        private System.Windows.Forms.TextBox txtAllestimento;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox txtImmatricolazione;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.TextBox txtTarga;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.TextBox txtColore;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.TextBox txtFatturabile;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.TextBox txtGaranziaScritta;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.TextBox txtFunzionario;
        private System.Windows.Forms.Label label19;
        private System.Windows.Forms.Label label20;
        private System.Windows.Forms.Label label22;
        private System.Windows.Forms.Label label23;
        private System.Windows.Forms.Label label28;
        private System.Windows.Forms.TextBox txtChilometri;
        private System.Windows.Forms.TextBox txtDataScadBollo;
        private System.Windows.Forms.TextBox txtDataEffRitiro;
        private System.Windows.Forms.TextBox txtQuotaz;
        private System.Windows.Forms.TextBox txtValutazione;
        private System.Windows.Forms.TextBox txtPrVendita;
        private System.Windows.Forms.TextBox txtMarca;
        private System.Windows.Forms.TextBox txtNote;
        private System.Windows.Forms.TabControl tabDettaglio;
        private System.Windows.Forms.Label lblTitolo;
        private System.Windows.Forms.Panel pnlTitolo;
        private System.Windows.Forms.TextBox txtCarrozzeria;
        private System.Windows.Forms.Label label14;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.TextBox txtMeccanica;
        private System.Windows.Forms.TextBox txtInterni;
        private System.Windows.Forms.Label label16;
        private System.Windows.Forms.Label label17;
        private System.Windows.Forms.TextBox txtPneumatici;
        private System.Windows.Forms.Label lblSpeseRipristino;
        private System.Windows.Forms.TabPage tabNote;

        /// <summary>
        /// Lays out a 240x320 maximized form with no border: a title panel on top, the tab control
        /// with tabs along its bottom edge, and the two buttons below it.
        /// </summary>
        private void InitializeComponent()
        {
            this.btnBack = new System.Windows.Forms.Button();
            this.btnAccessori = new System.Windows.Forms.Button();
            this.tabDettaglio = new System.Windows.Forms.TabControl();
            this.tabAuto = new System.Windows.Forms.TabPage();
            this.txtCodInfocar = new System.Windows.Forms.TextBox();
            this.labelInfocar = new System.Windows.Forms.Label();
            this.txtMarca = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.txtModello = new System.Windows.Forms.TextBox();
            this.txtAllestimento = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.txtImmatricolazione = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.tabStato = new System.Windows.Forms.TabPage();
            this.txtFunzionario = new System.Windows.Forms.TextBox();
            this.txtTarga = new System.Windows.Forms.TextBox();
            this.label7 = new System.Windows.Forms.Label();
            this.txtColore = new System.Windows.Forms.TextBox();
            this.label8 = new System.Windows.Forms.Label();
            this.txtChilometri = new System.Windows.Forms.TextBox();
            this.label9 = new System.Windows.Forms.Label();
            this.txtFatturabile = new System.Windows.Forms.TextBox();
            this.label11 = new System.Windows.Forms.Label();
            this.txtGaranziaScritta = new System.Windows.Forms.TextBox();
            this.label12 = new System.Windows.Forms.Label();
            this.label13 = new System.Windows.Forms.Label();
            this.tabEconomici = new System.Windows.Forms.TabPage();
            this.lblSpeseRipristino = new System.Windows.Forms.Label();
            this.txtCarrozzeria = new System.Windows.Forms.TextBox();
            this.label14 = new System.Windows.Forms.Label();
            this.txtMeccanica = new System.Windows.Forms.TextBox();
            this.txtInterni = new System.Windows.Forms.TextBox();
            this.label16 = new System.Windows.Forms.Label();
            this.txtPneumatici = new System.Windows.Forms.TextBox();
            this.txtQuotaz = new System.Windows.Forms.TextBox();
            this.label22 = new System.Windows.Forms.Label();
            this.txtValutazione = new System.Windows.Forms.TextBox();
            this.label23 = new System.Windows.Forms.Label();
            this.txtPrVendita = new System.Windows.Forms.TextBox();
            this.label28 = new System.Windows.Forms.Label();
            this.label17 = new System.Windows.Forms.Label();
            this.label15 = new System.Windows.Forms.Label();
            this.tabDate = new System.Windows.Forms.TabPage();
            this.txtDataScadBollo = new System.Windows.Forms.TextBox();
            this.txtDataEffRitiro = new System.Windows.Forms.TextBox();
            this.label20 = new System.Windows.Forms.Label();
            this.label19 = new System.Windows.Forms.Label();
            this.tabNote = new System.Windows.Forms.TabPage();
            this.label5 = new System.Windows.Forms.Label();
            this.txtNote = new System.Windows.Forms.TextBox();
            this.pnlTitolo = new System.Windows.Forms.Panel();
            this.lblTitolo = new System.Windows.Forms.Label();
            this.btnBack.Location = new System.Drawing.Point(5, 277);
            this.btnBack.Size = new System.Drawing.Size(110, 32);
            this.btnBack.Text = "Indietro";
            this.btnBack.Click += new System.EventHandler(this.btnBack_Click);
            // 
            // btnAccessori
            // 
            this.btnAccessori.Location = new System.Drawing.Point(125, 277);
            this.btnAccessori.Size = new System.Drawing.Size(110, 32);
            this.btnAccessori.Text = "Equipaggiam.";
            this.btnAccessori.Click += new System.EventHandler(this.btnAccessori_Click);
            // 
            // tabDettaglio
            // 
            this.tabDettaglio.Controls.Add(this.tabAuto);
            this.tabDettaglio.Controls.Add(this.tabStato);
            this.tabDettaglio.Controls.Add(this.tabEconomici);
            this.tabDettaglio.Controls.Add(this.tabDate);
            this.tabDettaglio.Controls.Add(this.tabNote);
            this.tabDettaglio.Alignment = System.Windows.Forms.TabAlignment.Bottom;
            this.tabDettaglio.SelectedIndex = 0;
            this.tabDettaglio.Size = new System.Drawing.Size(240, 272);
            // 
            // tabAuto
            // 
            this.tabAuto.Controls.Add(this.txtCodInfocar);
            this.tabAuto.Controls.Add(this.labelInfocar);
            this.tabAuto.Controls.Add(this.txtMarca);
            this.tabAuto.Controls.Add(this.label1);
            this.tabAuto.Controls.Add(this.label2);
            this.tabAuto.Controls.Add(this.txtModello);
            this.tabAuto.Controls.Add(this.txtAllestimento);
            this.tabAuto.Controls.Add(this.label3);
            this.tabAuto.Controls.Add(this.txtImmatricolazione);
            this.tabAuto.Controls.Add(this.label4);
            this.tabAuto.Location = new System.Drawing.Point(4, 4);
            this.tabAuto.Size = new System.Drawing.Size(232, 246);
            this.tabAuto.Text = "Generale";
            // 
            // txtCodInfocar
            // 
            this.txtCodInfocar.BackColor = System.Drawing.Color.White;
            this.txtCodInfocar.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold);
            this.txtCodInfocar.ForeColor = System.Drawing.Color.IndianRed;
            this.txtCodInfocar.Location = new System.Drawing.Point(8, 56);
            this.txtCodInfocar.ReadOnly = true;
            this.txtCodInfocar.Size = new System.Drawing.Size(88, 19);
            this.txtCodInfocar.Text = "";
            // 
            // labelInfocar
            // 
            this.labelInfocar.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.703297F, System.Drawing.FontStyle.Bold);
            this.labelInfocar.ForeColor = System.Drawing.Color.Navy;
            this.labelInfocar.Location = new System.Drawing.Point(8, 40);
            this.labelInfocar.Size = new System.Drawing.Size(88, 14);
            this.labelInfocar.Text = "Codice Infocar";
            // 
            // txtMarca
            // 
            this.txtMarca.BackColor = System.Drawing.Color.White;
            this.txtMarca.Location = new System.Drawing.Point(8, 100);
            this.txtMarca.Size = new System.Drawing.Size(215, 20);
            this.txtMarca.Text = "";
            // 
            // label1
            // 
            this.label1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label1.Location = new System.Drawing.Point(8, 84);
            this.label1.Size = new System.Drawing.Size(100, 14);
            this.label1.Text = "Marca";
            // 
            // label2
            // 
            this.label2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label2.Location = new System.Drawing.Point(8, 127);
            this.label2.Size = new System.Drawing.Size(100, 14);
            this.label2.Text = "Modello";
            // 
            // txtModello
            // 
            this.txtModello.BackColor = System.Drawing.Color.White;
            this.txtModello.Location = new System.Drawing.Point(8, 143);
            this.txtModello.Size = new System.Drawing.Size(215, 20);
            this.txtModello.Text = "";
            // 
            // txtAllestimento
            // 
            this.txtAllestimento.BackColor = System.Drawing.Color.White;
            this.txtAllestimento.Location = new System.Drawing.Point(8, 188);
            this.txtAllestimento.Multiline = true;
            this.txtAllestimento.Size = new System.Drawing.Size(215, 40);
            this.txtAllestimento.Text = "";
            // 
            // label3
            // 
            this.label3.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label3.Location = new System.Drawing.Point(8, 172);
            this.label3.Size = new System.Drawing.Size(100, 14);
            this.label3.Text = "Allestimento";
            // 
            // txtImmatricolazione
            // 
            this.txtImmatricolazione.BackColor = System.Drawing.Color.White;
            this.txtImmatricolazione.Location = new System.Drawing.Point(121, 56);
            this.txtImmatricolazione.ReadOnly = true;
            this.txtImmatricolazione.Size = new System.Drawing.Size(102, 20);
            this.txtImmatricolazione.Text = "";
            // 
            // label4
            // 
            this.label4.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label4.Location = new System.Drawing.Point(120, 40);
            this.label4.Size = new System.Drawing.Size(149, 14);
            this.label4.Text = "Periodo Immatric.";
            // 
            // tabStato
            // 
            this.tabStato.Controls.Add(this.txtFunzionario);
            this.tabStato.Controls.Add(this.txtTarga);
            this.tabStato.Controls.Add(this.label7);
            this.tabStato.Controls.Add(this.txtColore);
            this.tabStato.Controls.Add(this.label8);
            this.tabStato.Controls.Add(this.txtChilometri);
            this.tabStato.Controls.Add(this.label9);
            this.tabStato.Controls.Add(this.txtFatturabile);
            this.tabStato.Controls.Add(this.label11);
            this.tabStato.Controls.Add(this.txtGaranziaScritta);
            this.tabStato.Controls.Add(this.label12);
            this.tabStato.Controls.Add(this.label13);
            this.tabStato.Location = new System.Drawing.Point(4, 4);
            this.tabStato.Size = new System.Drawing.Size(232, 246);
            this.tabStato.Text = "Stato uso";
            // 
            // txtFunzionario
            // 
            this.txtFunzionario.BackColor = System.Drawing.Color.White;
            this.txtFunzionario.Location = new System.Drawing.Point(8, 143);
            this.txtFunzionario.Size = new System.Drawing.Size(215, 20);
            this.txtFunzionario.Text = "";
            // 
            // txtTarga
            // 
            this.txtTarga.BackColor = System.Drawing.Color.White;
            this.txtTarga.Location = new System.Drawing.Point(8, 56);
            this.txtTarga.Size = new System.Drawing.Size(88, 20);
            this.txtTarga.Text = "";
            // 
            // label7
            // 
            this.label7.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular);
            this.label7.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label7.Location = new System.Drawing.Point(8, 40);
            this.label7.Size = new System.Drawing.Size(63, 14);
            this.label7.Text = "Targa";
            // 
            // txtColore
            // 
            this.txtColore.BackColor = System.Drawing.Color.White;
            this.txtColore.Location = new System.Drawing.Point(8, 100);
            this.txtColore.Size = new System.Drawing.Size(215, 20);
            this.txtColore.Text = "";
            // 
            // label8
            // 
            this.label8.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label8.Location = new System.Drawing.Point(8, 84);
            this.label8.Size = new System.Drawing.Size(100, 14);
            this.label8.Text = "Colore";
            // 
            // txtChilometri
            // 
            this.txtChilometri.BackColor = System.Drawing.Color.White;
            this.txtChilometri.Location = new System.Drawing.Point(121, 56);
            this.txtChilometri.Size = new System.Drawing.Size(102, 20);
            this.txtChilometri.Text = "";
            // 
            // label9
            // 
            this.label9.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label9.Location = new System.Drawing.Point(122, 40);
            this.label9.Size = new System.Drawing.Size(110, 14);
            this.label9.Text = "Chilometri percorsi";
            // 
            // txtFatturabile
            // 
            this.txtFatturabile.BackColor = System.Drawing.Color.White;
            this.txtFatturabile.Location = new System.Drawing.Point(198, 188);
            this.txtFatturabile.Size = new System.Drawing.Size(25, 20);
            this.txtFatturabile.Text = "";
            // 
            // label11
            // 
            this.label11.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label11.Location = new System.Drawing.Point(128, 190);
            this.label11.Size = new System.Drawing.Size(72, 14);
            this.label11.Text = "Fatturabile";
            // 
            // txtGaranziaScritta
            // 
            this.txtGaranziaScritta.BackColor = System.Drawing.Color.White;
            this.txtGaranziaScritta.Location = new System.Drawing.Point(72, 188);
            this.txtGaranziaScritta.Size = new System.Drawing.Size(25, 20);
            this.txtGaranziaScritta.Text = "";
            // 
            // label12
            // 
            this.label12.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label12.Location = new System.Drawing.Point(8, 190);
            this.label12.Size = new System.Drawing.Size(80, 14);
            this.label12.Text = "Garanzia";
            // 
            // label13
            // 
            this.label13.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label13.Location = new System.Drawing.Point(8, 127);
            this.label13.Size = new System.Drawing.Size(114, 14);
            this.label13.Text = "Funzionario";
            // 
            // tabEconomici
            // 
            this.tabEconomici.Controls.Add(this.lblSpeseRipristino);
            this.tabEconomici.Controls.Add(this.txtCarrozzeria);
            this.tabEconomici.Controls.Add(this.label14);
            this.tabEconomici.Controls.Add(this.txtMeccanica);
            this.tabEconomici.Controls.Add(this.txtInterni);
            this.tabEconomici.Controls.Add(this.label16);
            this.tabEconomici.Controls.Add(this.txtPneumatici);
            this.tabEconomici.Controls.Add(this.txtQuotaz);
            this.tabEconomici.Controls.Add(this.label22);
            this.tabEconomici.Controls.Add(this.txtValutazione);
            this.tabEconomici.Controls.Add(this.label23);
            this.tabEconomici.Controls.Add(this.txtPrVendita);
            this.tabEconomici.Controls.Add(this.label28);
            this.tabEconomici.Controls.Add(this.label17);
            this.tabEconomici.Controls.Add(this.label15);
            this.tabEconomici.Location = new System.Drawing.Point(4, 4);
            this.tabEconomici.Size = new System.Drawing.Size(232, 246);
            this.tabEconomici.Text = "Prezzi";
            // 
            // lblSpeseRipristino
            // 
            this.lblSpeseRipristino.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.703297F, System.Drawing.FontStyle.Bold);
            this.lblSpeseRipristino.Location = new System.Drawing.Point(7, 90);
            this.lblSpeseRipristino.Size = new System.Drawing.Size(120, 20);
            this.lblSpeseRipristino.Text = "Spese di ripristino";
            // 
            // txtCarrozzeria
            // 
            this.txtCarrozzeria.BackColor = System.Drawing.Color.White;
            this.txtCarrozzeria.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
            this.txtCarrozzeria.Location = new System.Drawing.Point(144, 110);
            this.txtCarrozzeria.Size = new System.Drawing.Size(80, 20);
            this.txtCarrozzeria.Text = "";
            // 
            // label14
            // 
            this.label14.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.703297F, System.Drawing.FontStyle.Regular);
            this.label14.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label14.Location = new System.Drawing.Point(8, 112);
            this.label14.Size = new System.Drawing.Size(216, 14);
            this.label14.Text = "Carrozzeria";
            // 
            // txtMeccanica
            // 
            this.txtMeccanica.BackColor = System.Drawing.Color.White;
            this.txtMeccanica.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
            this.txtMeccanica.Location = new System.Drawing.Point(144, 134);
            this.txtMeccanica.Size = new System.Drawing.Size(80, 20);
            this.txtMeccanica.Text = "";
            // 
            // txtInterni
            // 
            this.txtInterni.BackColor = System.Drawing.Color.White;
            this.txtInterni.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
            this.txtInterni.Location = new System.Drawing.Point(144, 158);
            this.txtInterni.Size = new System.Drawing.Size(80, 20);
            this.txtInterni.Text = "";
            // 
            // label16
            // 
            this.label16.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.703297F, System.Drawing.FontStyle.Regular);
            this.label16.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label16.Location = new System.Drawing.Point(8, 160);
            this.label16.Size = new System.Drawing.Size(216, 14);
            this.label16.Text = "Interni";
            // 
            // txtPneumatici
            // 
            this.txtPneumatici.BackColor = System.Drawing.Color.White;
            this.txtPneumatici.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
            this.txtPneumatici.Location = new System.Drawing.Point(144, 182);
            this.txtPneumatici.Size = new System.Drawing.Size(80, 20);
            this.txtPneumatici.Text = "";
            // 
            // txtQuotaz
            // 
            this.txtQuotaz.BackColor = System.Drawing.Color.FromArgb(255, 255, 225);
            this.txtQuotaz.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
            this.txtQuotaz.Location = new System.Drawing.Point(144, 40);
            this.txtQuotaz.Size = new System.Drawing.Size(80, 20);
            this.txtQuotaz.Text = "";
            // 
            // label22
            // 
            this.label22.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label22.Location = new System.Drawing.Point(8, 40);
            this.label22.Size = new System.Drawing.Size(208, 15);
            this.label22.Text = "Quotaz. Quattroruote";
            // 
            // txtValutazione
            // 
            this.txtValutazione.BackColor = System.Drawing.Color.White;
            this.txtValutazione.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
            this.txtValutazione.Location = new System.Drawing.Point(144, 64);
            this.txtValutazione.Size = new System.Drawing.Size(80, 20);
            this.txtValutazione.Text = "";
            // 
            // label23
            // 
            this.label23.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label23.Location = new System.Drawing.Point(8, 64);
            this.label23.Size = new System.Drawing.Size(126, 15);
            this.label23.Text = "Valutazione usato";
            // 
            // txtPrVendita
            // 
            this.txtPrVendita.BackColor = System.Drawing.Color.White;
            this.txtPrVendita.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
            this.txtPrVendita.Location = new System.Drawing.Point(144, 212);
            this.txtPrVendita.Size = new System.Drawing.Size(80, 20);
            this.txtPrVendita.Text = "";
            // 
            // label28
            // 
            this.label28.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.703297F, System.Drawing.FontStyle.Bold);
            this.label28.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label28.Location = new System.Drawing.Point(7, 215);
            this.label28.Size = new System.Drawing.Size(209, 15);
            this.label28.Text = "Prezzo di vendita";
            // 
            // label17
            // 
            this.label17.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.703297F, System.Drawing.FontStyle.Regular);
            this.label17.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label17.Location = new System.Drawing.Point(8, 185);
            this.label17.Size = new System.Drawing.Size(216, 14);
            this.label17.Text = "Pneumatici";
            // 
            // label15
            // 
            this.label15.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.703297F, System.Drawing.FontStyle.Regular);
            this.label15.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label15.Location = new System.Drawing.Point(8, 137);
            this.label15.Size = new System.Drawing.Size(216, 14);
            this.label15.Text = "Meccanica";
            // 
            // tabDate
            // 
            this.tabDate.Controls.Add(this.txtDataScadBollo);
            this.tabDate.Controls.Add(this.txtDataEffRitiro);
            this.tabDate.Controls.Add(this.label20);
            this.tabDate.Controls.Add(this.label19);
            this.tabDate.Location = new System.Drawing.Point(4, 4);
            this.tabDate.Size = new System.Drawing.Size(232, 246);
            this.tabDate.Text = "Date";
            // 
            // txtDataScadBollo
            // 
            this.txtDataScadBollo.BackColor = System.Drawing.Color.White;
            this.txtDataScadBollo.Location = new System.Drawing.Point(136, 81);
            this.txtDataScadBollo.Size = new System.Drawing.Size(88, 20);
            this.txtDataScadBollo.Text = "";
            // 
            // txtDataEffRitiro
            // 
            this.txtDataEffRitiro.BackColor = System.Drawing.Color.White;
            this.txtDataEffRitiro.Location = new System.Drawing.Point(136, 54);
            this.txtDataEffRitiro.Size = new System.Drawing.Size(88, 20);
            this.txtDataEffRitiro.Text = "";
            // 
            // label20
            // 
            this.label20.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label20.Location = new System.Drawing.Point(8, 56);
            this.label20.Size = new System.Drawing.Size(216, 15);
            this.label20.Text = "Data effettivo ritiro";
            // 
            // label19
            // 
            this.label19.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label19.Location = new System.Drawing.Point(8, 84);
            this.label19.Size = new System.Drawing.Size(216, 15);
            this.label19.Text = "Data scadenza bollo";
            // 
            // tabNote
            // 
            this.tabNote.Controls.Add(this.label5);
            this.tabNote.Controls.Add(this.txtNote);
            this.tabNote.Location = new System.Drawing.Point(4, 4);
            this.tabNote.Size = new System.Drawing.Size(232, 246);
            this.tabNote.Text = "Note";
            // 
            // label5
            // 
            this.label5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.703297F, System.Drawing.FontStyle.Regular);
            this.label5.Location = new System.Drawing.Point(8, 40);
            this.label5.Size = new System.Drawing.Size(32, 14);
            this.label5.Text = "Note: ";
            // 
            // txtNote
            // 
            this.txtNote.BackColor = System.Drawing.Color.White;
            this.txtNote.Location = new System.Drawing.Point(7, 58);
            this.txtNote.Multiline = true;
            this.txtNote.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtNote.Size = new System.Drawing.Size(216, 176);
            this.txtNote.Text = "";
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
            this.lblTitolo.Text = "DETTAGLIO AUTO";

            // 
            // DetailForm
            //
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.BackColor = System.Drawing.Color.Navy;
            this.ClientSize = new System.Drawing.Size(240, 320);
            this.ControlBox = false;
            this.Controls.Add(this.pnlTitolo);
            this.Controls.Add(this.tabDettaglio);

            this.Controls.Add(this.btnBack);
            this.Controls.Add(this.btnAccessori);
            this.Text = "Dettaglio auto";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
        }
        #endregion // Component designer generated code
            
        #region btnBack_click
        private void btnBack_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }
        #endregion // btnBack_click

        #endregion

        #region Events
        public void findDetail(string targa)
        {
            // Doubles each apostrophe so the plate can sit inside a quoted SQL literal, e.g. O'K
            // becomes O''K; null passes through unchanged to TextUtil.SurroundedWithApex.
            string targaSql = targa == null ? null : targa.Replace("'", "''");
            _rs.Open(StockUsatoApp.sqldetail + TextUtil.SurroundedWithApex(targaSql),
                Dbutil.GetConnection(StockUsatoApp.DbName),
                LockType.ReadOnly);
            
            // When no row matches, no box is filled and EQUIP keeps its earlier value, so the
            // equipment button shows what was there before.
            if (_rs.Count > 0)
            {
                sTARGA = _rs.Fields["sTARGA"].Value.ToString();
                EQUIP = _rs.Fields["EQUIP"].Value.ToString().Replace(" - ", "\r\n");
                setFields();
            }
        }
        /// <summary>
        /// Reads every column from the current row, so it needs the recordset open and positioned
        /// on a row, as findDetail leaves it. Amount columns go through TextUtil.objectADestra; the
        /// other columns use plain ToString.
        /// </summary>
        private void setFields()
        {
            txtCodInfocar.Text = TextUtil.SwapCodiceInfocar(_rs.Fields["fkAAMMINFOCAR"].Value.ToString());
            txtImmatricolazione.Text = _rs.Fields["sPERIMM"].Value.ToString();
            txtAllestimento.Text = _rs.Fields["USA_DESALL"].Value.ToString();
            txtNote.Text = _rs.Fields["NOTE_NOTE"].Value.ToString();
            txtTarga.Text = _rs.Fields["sTARGA"].Value.ToString();
            txtChilometri.Text = _rs.Fields["lKMPERCI"].Value.ToString();
            txtGaranziaScritta.Text = _rs.Fields["sGARANZIA"].Value.ToString();
            txtFatturabile.Text = _rs.Fields["sFATTURABILE"].Value.ToString();
            txtCarrozzeria.Text = TextUtil.objectADestra(_rs.Fields["dbRIPCARRE"].Value);
            txtMeccanica.Text = TextUtil.objectADestra(_rs.Fields["dbRIPMECCE"].Value);
            txtPneumatici.Text = TextUtil.objectADestra(_rs.Fields["dbRIPPNEUE"].Value);
            txtInterni.Text = TextUtil.objectADestra(_rs.Fields["dbRIPINTE"].Value);

            txtDataScadBollo.Text = _rs.Fields["dDATSCADBOLLO"].Value.ToString();
            txtDataEffRitiro.Text = _rs.Fields["dDATRIT"].Value.ToString();
            txtValutazione.Text = TextUtil.objectADestra(_rs.Fields["dbPRERITE"].Value);
            txtPrVendita.Text = TextUtil.objectADestra(_rs.Fields["dbPREVENE"].Value);
            txtColore.Text = _rs.Fields["fkCOLORE"].Value.ToString();

            txtFunzionario.Text = _rs.Fields["sFUNZIORIT"].Value.ToString();
            txtMarca.Text = _rs.Fields["USA_DESMAR"].Value.ToString();
            txtModello.Text = TextUtil.ResizeModello(_rs.Fields["USA_DESMOD"].Value.ToString());
            txtQuotaz.Text = TextUtil.objectADestra(_rs.Fields["QUO_USAEURO"].Value);
            // Closing here makes this the last reader of the row; any further field access needs a
            // new findDetail.
            _rs.Close();

        }
        #endregion

        /// <summary>
        /// Sets the text again on each press so the dialog always shows this form's current EQUIP.
        /// ShowDialog blocks until the equipment form is closed.
        /// </summary>
        private void btnAccessori_Click(object sender, System.EventArgs e)
        {
            if (formEquip == null)
                formEquip = new EquipForm();
            formEquip.setText(this.EQUIP);
            formEquip.ShowDialog();
        }
    }
    #endregion // Class DetailForm 
}
