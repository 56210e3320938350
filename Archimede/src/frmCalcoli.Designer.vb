Option Explicit On 

Imports Microsoft.WindowsCE.Forms

Partial Public Class frmCalcoli
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCalcoli))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Elenco_Tipi_Pagamento = New System.Windows.Forms.ComboBox
        Me.Elenco_Piani = New System.Windows.Forms.ComboBox
        Me.Elenco_Tipi_Piano = New System.Windows.Forms.ComboBox
        Me.Elenco_Car_Line = New System.Windows.Forms.ComboBox
        Me.Elenco_Nuovo_Usato = New System.Windows.Forms.ComboBox
        Me.Elenco_Provincie = New System.Windows.Forms.ComboBox
        Me.Elenco_Dealer = New System.Windows.Forms.ComboBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Rata_Totale = New System.Windows.Forms.TextBox
        Me.TaegPerc = New System.Windows.Forms.TextBox
        Me.Lbl_Manutenzione = New System.Windows.Forms.Label
        Me.Lbl_Assicurazione = New System.Windows.Forms.Label
        Me.Elenco_Assicurazione = New System.Windows.Forms.ComboBox
        Me.Elenco_Manutenzione = New System.Windows.Forms.ComboBox
        Me.Lbl_Perfetto = New System.Windows.Forms.Label
        Me.Ck_Perfetto = New System.Windows.Forms.CheckBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Anticipo = New System.Windows.Forms.TextBox
        Me.Valore_Vettura = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Importo_Vfg = New System.Windows.Forms.TextBox
        Me.Elenco_Balloon = New System.Windows.Forms.ComboBox
        Me.Tan = New System.Windows.Forms.TextBox
        Me.Elenco_Durate = New System.Windows.Forms.ComboBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Lbl_Bolli = New System.Windows.Forms.Label
        Me.Spese_Bolli = New System.Windows.Forms.TextBox
        Me.Lbl_Rata_Tipo_Pagamento = New System.Windows.Forms.Label
        Me.Rata_Tipo_Pagamento = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.ContributoDlr_Riep = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.Rata_Totale_Riep = New System.Windows.Forms.TextBox
        Me.Lbl_Rata_Assicurazione = New System.Windows.Forms.Label
        Me.Rata_Assicurazione = New System.Windows.Forms.TextBox
        Me.Lbl_Rata_Manutenzione = New System.Windows.Forms.Label
        Me.Rata_Manutenzione = New System.Windows.Forms.TextBox
        Me.Lbl_Rata_Perfetto = New System.Windows.Forms.Label
        Me.Rata_Perfetto = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Rata_Mensile = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Totale_Da_Finanziare = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Spese_Dossier = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Valore_Da_Finanziare = New System.Windows.Forms.TextBox
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.cmdRicalcolaRata = New System.Windows.Forms.Button
        Me.Label21 = New System.Windows.Forms.Label
        Me.Rata_Budget = New System.Windows.Forms.TextBox
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.InputPanel1 = New InputPanel
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.MenuItem1)
        '
        'MenuItem1
        '
        Me.MenuItem1.MenuItems.Add(Me.MenuItem2)
        Me.MenuItem1.Text = "File"
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "Esci"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(240, 270)
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Elenco_Tipi_Pagamento)
        Me.TabPage1.Controls.Add(Me.Elenco_Piani)
        Me.TabPage1.Controls.Add(Me.Elenco_Tipi_Piano)
        Me.TabPage1.Controls.Add(Me.Elenco_Car_Line)
        Me.TabPage1.Controls.Add(Me.Elenco_Nuovo_Usato)
        Me.TabPage1.Controls.Add(Me.Elenco_Provincie)
        Me.TabPage1.Controls.Add(Me.Elenco_Dealer)
        Me.TabPage1.Location = New System.Drawing.Point(4, 4)
        Me.TabPage1.Size = New System.Drawing.Size(232, 244)
        Me.TabPage1.Text = "Pag. 1"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label7.ForeColor = System.Drawing.Color.Yellow
        Me.Label7.Location = New System.Drawing.Point(7, 5)
        Me.Label7.Size = New System.Drawing.Size(192, 15)
        Me.Label7.Text = "Dealer"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label6.ForeColor = System.Drawing.Color.Yellow
        Me.Label6.Location = New System.Drawing.Point(65, 41)
        Me.Label6.Size = New System.Drawing.Size(160, 15)
        Me.Label6.Text = "Tipo Veicolo"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.Color.Yellow
        Me.Label5.Location = New System.Drawing.Point(7, 41)
        Me.Label5.Size = New System.Drawing.Size(47, 15)
        Me.Label5.Text = "Prov."
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label4.ForeColor = System.Drawing.Color.Yellow
        Me.Label4.Location = New System.Drawing.Point(7, 78)
        Me.Label4.Size = New System.Drawing.Size(192, 15)
        Me.Label4.Text = "Car Line"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.Yellow
        Me.Label3.Location = New System.Drawing.Point(7, 114)
        Me.Label3.Size = New System.Drawing.Size(192, 15)
        Me.Label3.Text = "Tipo di Finanziamento"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.Color.Yellow
        Me.Label2.Location = New System.Drawing.Point(7, 150)
        Me.Label2.Size = New System.Drawing.Size(192, 15)
        Me.Label2.Text = "Piano di Finanziamento"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.Yellow
        Me.Label1.Location = New System.Drawing.Point(7, 186)
        Me.Label1.Size = New System.Drawing.Size(192, 15)
        Me.Label1.Text = "Tipo Pagamento"
        '
        'Elenco_Tipi_Pagamento
        '
        Me.Elenco_Tipi_Pagamento.Location = New System.Drawing.Point(5, 201)
        Me.Elenco_Tipi_Pagamento.Size = New System.Drawing.Size(225, 21)
        '
        'Elenco_Piani
        '
        Me.Elenco_Piani.Location = New System.Drawing.Point(5, 165)
        Me.Elenco_Piani.Size = New System.Drawing.Size(225, 21)
        '
        'Elenco_Tipi_Piano
        '
        Me.Elenco_Tipi_Piano.Location = New System.Drawing.Point(5, 129)
        Me.Elenco_Tipi_Piano.Size = New System.Drawing.Size(225, 21)
        '
        'Elenco_Car_Line
        '
        Me.Elenco_Car_Line.Location = New System.Drawing.Point(5, 93)
        Me.Elenco_Car_Line.Size = New System.Drawing.Size(225, 21)
        '
        'Elenco_Nuovo_Usato
        '
        Me.Elenco_Nuovo_Usato.Location = New System.Drawing.Point(65, 56)
        Me.Elenco_Nuovo_Usato.Size = New System.Drawing.Size(165, 21)
        '
        'Elenco_Provincie
        '
        Me.Elenco_Provincie.Location = New System.Drawing.Point(5, 56)
        Me.Elenco_Provincie.Size = New System.Drawing.Size(55, 21)
        '
        'Elenco_Dealer
        '
        Me.Elenco_Dealer.Location = New System.Drawing.Point(5, 20)
        Me.Elenco_Dealer.Size = New System.Drawing.Size(225, 21)
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label14)
        Me.TabPage2.Controls.Add(Me.Label13)
        Me.TabPage2.Controls.Add(Me.Rata_Totale)
        Me.TabPage2.Controls.Add(Me.TaegPerc)
        Me.TabPage2.Controls.Add(Me.Lbl_Manutenzione)
        Me.TabPage2.Controls.Add(Me.Lbl_Assicurazione)
        Me.TabPage2.Controls.Add(Me.Elenco_Assicurazione)
        Me.TabPage2.Controls.Add(Me.Elenco_Manutenzione)
        Me.TabPage2.Controls.Add(Me.Lbl_Perfetto)
        Me.TabPage2.Controls.Add(Me.Ck_Perfetto)
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Controls.Add(Me.Label12)
        Me.TabPage2.Controls.Add(Me.Anticipo)
        Me.TabPage2.Controls.Add(Me.Valore_Vettura)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.Importo_Vfg)
        Me.TabPage2.Controls.Add(Me.Elenco_Balloon)
        Me.TabPage2.Controls.Add(Me.Tan)
        Me.TabPage2.Controls.Add(Me.Elenco_Durate)
        Me.TabPage2.Location = New System.Drawing.Point(4, 4)
        Me.TabPage2.Size = New System.Drawing.Size(232, 244)
        Me.TabPage2.Text = "Pag. 2"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label14.ForeColor = System.Drawing.Color.Yellow
        Me.Label14.Location = New System.Drawing.Point(5, 222)
        Me.Label14.Size = New System.Drawing.Size(120, 15)
        Me.Label14.Text = "Rata Totale"
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label13.ForeColor = System.Drawing.Color.Yellow
        Me.Label13.Location = New System.Drawing.Point(5, 197)
        Me.Label13.Size = New System.Drawing.Size(70, 15)
        Me.Label13.Text = "Taeg %"
        '
        'Rata_Totale
        '
        Me.Rata_Totale.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.Rata_Totale.Enabled = False
        Me.Rata_Totale.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Rata_Totale.ForeColor = System.Drawing.Color.Navy
        Me.Rata_Totale.Location = New System.Drawing.Point(135, 220)
        Me.Rata_Totale.Multiline = True
        Me.Rata_Totale.Size = New System.Drawing.Size(95, 20)
        Me.Rata_Totale.Text = ""
        Me.Rata_Totale.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TaegPerc
        '
        Me.TaegPerc.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.TaegPerc.Enabled = False
        Me.TaegPerc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TaegPerc.ForeColor = System.Drawing.Color.Navy
        Me.TaegPerc.Location = New System.Drawing.Point(180, 195)
        Me.TaegPerc.Multiline = True
        Me.TaegPerc.Size = New System.Drawing.Size(50, 20)
        Me.TaegPerc.Text = ""
        Me.TaegPerc.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lbl_Manutenzione
        '
        Me.Lbl_Manutenzione.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Lbl_Manutenzione.ForeColor = System.Drawing.Color.Yellow
        Me.Lbl_Manutenzione.Location = New System.Drawing.Point(5, 122)
        Me.Lbl_Manutenzione.Size = New System.Drawing.Size(192, 15)
        Me.Lbl_Manutenzione.Text = "Manutenzione"
        '
        'Lbl_Assicurazione
        '
        Me.Lbl_Assicurazione.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Lbl_Assicurazione.ForeColor = System.Drawing.Color.Yellow
        Me.Lbl_Assicurazione.Location = New System.Drawing.Point(5, 157)
        Me.Lbl_Assicurazione.Size = New System.Drawing.Size(192, 15)
        Me.Lbl_Assicurazione.Text = "Assicurazione"
        '
        'Elenco_Assicurazione
        '
        Me.Elenco_Assicurazione.Location = New System.Drawing.Point(5, 172)
        Me.Elenco_Assicurazione.Size = New System.Drawing.Size(225, 21)
        '
        'Elenco_Manutenzione
        '
        Me.Elenco_Manutenzione.Location = New System.Drawing.Point(5, 137)
        Me.Elenco_Manutenzione.Size = New System.Drawing.Size(225, 21)
        '
        'Lbl_Perfetto
        '
        Me.Lbl_Perfetto.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Lbl_Perfetto.ForeColor = System.Drawing.Color.Yellow
        Me.Lbl_Perfetto.Location = New System.Drawing.Point(5, 105)
        Me.Lbl_Perfetto.Size = New System.Drawing.Size(120, 15)
        Me.Lbl_Perfetto.Text = "Perfetto"
        '
        'Ck_Perfetto
        '
        Me.Ck_Perfetto.Location = New System.Drawing.Point(135, 105)
        Me.Ck_Perfetto.Size = New System.Drawing.Size(15, 15)
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label11.ForeColor = System.Drawing.Color.Yellow
        Me.Label11.Location = New System.Drawing.Point(5, 85)
        Me.Label11.Size = New System.Drawing.Size(120, 15)
        Me.Label11.Text = "Anticipo"
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label12.ForeColor = System.Drawing.Color.Yellow
        Me.Label12.Location = New System.Drawing.Point(5, 60)
        Me.Label12.Size = New System.Drawing.Size(120, 15)
        Me.Label12.Text = "Valore Vettura"
        '
        'Anticipo
        '
        Me.Anticipo.BackColor = System.Drawing.SystemColors.Info
        Me.Anticipo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Anticipo.ForeColor = System.Drawing.Color.Navy
        Me.Anticipo.Location = New System.Drawing.Point(135, 80)
        Me.Anticipo.Size = New System.Drawing.Size(95, 20)
        Me.Anticipo.Text = ""
        '
        'Valore_Vettura
        '
        Me.Valore_Vettura.BackColor = System.Drawing.SystemColors.Info
        Me.Valore_Vettura.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Valore_Vettura.ForeColor = System.Drawing.Color.Navy
        Me.Valore_Vettura.Location = New System.Drawing.Point(135, 55)
        Me.Valore_Vettura.Size = New System.Drawing.Size(95, 20)
        Me.Valore_Vettura.Text = ""
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label10.ForeColor = System.Drawing.Color.Yellow
        Me.Label10.Location = New System.Drawing.Point(5, 34)
        Me.Label10.Size = New System.Drawing.Size(42, 15)
        Me.Label10.Text = "Balloon"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label9.ForeColor = System.Drawing.Color.Yellow
        Me.Label9.Location = New System.Drawing.Point(5, 7)
        Me.Label9.Size = New System.Drawing.Size(42, 15)
        Me.Label9.Text = "Durata"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label8.ForeColor = System.Drawing.Color.Yellow
        Me.Label8.Location = New System.Drawing.Point(130, 7)
        Me.Label8.Size = New System.Drawing.Size(42, 15)
        Me.Label8.Text = "Tan %"
        '
        'Importo_Vfg
        '
        Me.Importo_Vfg.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.Importo_Vfg.Enabled = False
        Me.Importo_Vfg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Importo_Vfg.ForeColor = System.Drawing.Color.Navy
        Me.Importo_Vfg.Location = New System.Drawing.Point(135, 30)
        Me.Importo_Vfg.Multiline = True
        Me.Importo_Vfg.Size = New System.Drawing.Size(95, 20)
        Me.Importo_Vfg.Text = ""
        Me.Importo_Vfg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Elenco_Balloon
        '
        Me.Elenco_Balloon.Location = New System.Drawing.Point(50, 30)
        Me.Elenco_Balloon.Size = New System.Drawing.Size(75, 21)
        '
        'Tan
        '
        Me.Tan.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.Tan.Enabled = False
        Me.Tan.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Tan.ForeColor = System.Drawing.Color.Navy
        Me.Tan.Location = New System.Drawing.Point(180, 5)
        Me.Tan.Multiline = True
        Me.Tan.Size = New System.Drawing.Size(50, 20)
        Me.Tan.Text = ""
        Me.Tan.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Elenco_Durate
        '
        Me.Elenco_Durate.Location = New System.Drawing.Point(50, 5)
        Me.Elenco_Durate.Size = New System.Drawing.Size(75, 21)
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Lbl_Bolli)
        Me.TabPage3.Controls.Add(Me.Spese_Bolli)
        Me.TabPage3.Controls.Add(Me.Lbl_Rata_Tipo_Pagamento)
        Me.TabPage3.Controls.Add(Me.Rata_Tipo_Pagamento)
        Me.TabPage3.Controls.Add(Me.Label20)
        Me.TabPage3.Controls.Add(Me.ContributoDlr_Riep)
        Me.TabPage3.Controls.Add(Me.Label19)
        Me.TabPage3.Controls.Add(Me.Rata_Totale_Riep)
        Me.TabPage3.Controls.Add(Me.Lbl_Rata_Assicurazione)
        Me.TabPage3.Controls.Add(Me.Rata_Assicurazione)
        Me.TabPage3.Controls.Add(Me.Lbl_Rata_Manutenzione)
        Me.TabPage3.Controls.Add(Me.Rata_Manutenzione)
        Me.TabPage3.Controls.Add(Me.Lbl_Rata_Perfetto)
        Me.TabPage3.Controls.Add(Me.Rata_Perfetto)
        Me.TabPage3.Controls.Add(Me.Label18)
        Me.TabPage3.Controls.Add(Me.Rata_Mensile)
        Me.TabPage3.Controls.Add(Me.Label17)
        Me.TabPage3.Controls.Add(Me.Totale_Da_Finanziare)
        Me.TabPage3.Controls.Add(Me.Label16)
        Me.TabPage3.Controls.Add(Me.Spese_Dossier)
        Me.TabPage3.Controls.Add(Me.Label15)
        Me.TabPage3.Controls.Add(Me.Valore_Da_Finanziare)
        Me.TabPage3.Location = New System.Drawing.Point(4, 4)
        Me.TabPage3.Size = New System.Drawing.Size(232, 244)
        Me.TabPage3.Text = "Riepilogo"
        '
        'Lbl_Bolli
        '
        Me.Lbl_Bolli.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Lbl_Bolli.ForeColor = System.Drawing.Color.Yellow
        Me.Lbl_Bolli.Location = New System.Drawing.Point(5, 220)
        Me.Lbl_Bolli.Size = New System.Drawing.Size(130, 15)
        Me.Lbl_Bolli.Text = "Bolli"
        '
        'Spese_Bolli
        '
        Me.Spese_Bolli.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.Spese_Bolli.Enabled = False
        Me.Spese_Bolli.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Spese_Bolli.ForeColor = System.Drawing.Color.Navy
        Me.Spese_Bolli.Location = New System.Drawing.Point(135, 215)
        Me.Spese_Bolli.Multiline = True
        Me.Spese_Bolli.Size = New System.Drawing.Size(95, 20)
        Me.Spese_Bolli.Text = ""
        Me.Spese_Bolli.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Lbl_Rata_Tipo_Pagamento
        '
        Me.Lbl_Rata_Tipo_Pagamento.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Lbl_Rata_Tipo_Pagamento.ForeColor = System.Drawing.Color.Yellow
        Me.Lbl_Rata_Tipo_Pagamento.Location = New System.Drawing.Point(5, 199)
        Me.Lbl_Rata_Tipo_Pagamento.Size = New System.Drawing.Size(130, 15)
        Me.Lbl_Rata_Tipo_Pagamento.Text = "Tipo Pag."
        '
        'Rata_Tipo_Pagamento
        '
        Me.Rata_Tipo_Pagamento.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.Rata_Tipo_Pagamento.Enabled = False
        Me.Rata_Tipo_Pagamento.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Rata_Tipo_Pagamento.ForeColor = System.Drawing.Color.Navy
        Me.Rata_Tipo_Pagamento.Location = New System.Drawing.Point(135, 194)
        Me.Rata_Tipo_Pagamento.Multiline = True
        Me.Rata_Tipo_Pagamento.Size = New System.Drawing.Size(95, 20)
        Me.Rata_Tipo_Pagamento.Text = ""
        Me.Rata_Tipo_Pagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label20.ForeColor = System.Drawing.Color.Yellow
        Me.Label20.Location = New System.Drawing.Point(5, 176)
        Me.Label20.Size = New System.Drawing.Size(130, 15)
        Me.Label20.Text = "Contributo"
        '
        'ContributoDlr_Riep
        '
        Me.ContributoDlr_Riep.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.ContributoDlr_Riep.Enabled = False
        Me.ContributoDlr_Riep.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ContributoDlr_Riep.ForeColor = System.Drawing.Color.Navy
        Me.ContributoDlr_Riep.Location = New System.Drawing.Point(135, 173)
        Me.ContributoDlr_Riep.Multiline = True
        Me.ContributoDlr_Riep.Size = New System.Drawing.Size(95, 20)
        Me.ContributoDlr_Riep.Text = ""
        Me.ContributoDlr_Riep.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label19.ForeColor = System.Drawing.Color.Yellow
        Me.Label19.Location = New System.Drawing.Point(5, 155)
        Me.Label19.Size = New System.Drawing.Size(130, 15)
        Me.Label19.Text = "Rata Totale"
        '
        'Rata_Totale_Riep
        '
        Me.Rata_Totale_Riep.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.Rata_Totale_Riep.Enabled = False
        Me.Rata_Totale_Riep.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Rata_Totale_Riep.ForeColor = System.Drawing.Color.Navy
        Me.Rata_Totale_Riep.Location = New System.Drawing.Point(135, 152)
        Me.Rata_Totale_Riep.Multiline = True
        Me.Rata_Totale_Riep.Size = New System.Drawing.Size(95, 20)
        Me.Rata_Totale_Riep.Text = ""
        Me.Rata_Totale_Riep.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Lbl_Rata_Assicurazione
        '
        Me.Lbl_Rata_Assicurazione.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Lbl_Rata_Assicurazione.ForeColor = System.Drawing.Color.Yellow
        Me.Lbl_Rata_Assicurazione.Location = New System.Drawing.Point(5, 134)
        Me.Lbl_Rata_Assicurazione.Size = New System.Drawing.Size(130, 15)
        Me.Lbl_Rata_Assicurazione.Text = "Assicurazione"
        '
        'Rata_Assicurazione
        '
        Me.Rata_Assicurazione.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.Rata_Assicurazione.Enabled = False
        Me.Rata_Assicurazione.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Rata_Assicurazione.ForeColor = System.Drawing.Color.Navy
        Me.Rata_Assicurazione.Location = New System.Drawing.Point(135, 131)
        Me.Rata_Assicurazione.Multiline = True
        Me.Rata_Assicurazione.Size = New System.Drawing.Size(95, 20)
        Me.Rata_Assicurazione.Text = ""
        Me.Rata_Assicurazione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Lbl_Rata_Manutenzione
        '
        Me.Lbl_Rata_Manutenzione.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Lbl_Rata_Manutenzione.ForeColor = System.Drawing.Color.Yellow
        Me.Lbl_Rata_Manutenzione.Location = New System.Drawing.Point(5, 115)
        Me.Lbl_Rata_Manutenzione.Size = New System.Drawing.Size(130, 15)
        Me.Lbl_Rata_Manutenzione.Text = "Manutenzione"
        '
        'Rata_Manutenzione
        '
        Me.Rata_Manutenzione.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.Rata_Manutenzione.Enabled = False
        Me.Rata_Manutenzione.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Rata_Manutenzione.ForeColor = System.Drawing.Color.Navy
        Me.Rata_Manutenzione.Location = New System.Drawing.Point(135, 110)
        Me.Rata_Manutenzione.Multiline = True
        Me.Rata_Manutenzione.Size = New System.Drawing.Size(95, 20)
        Me.Rata_Manutenzione.Text = ""
        Me.Rata_Manutenzione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Lbl_Rata_Perfetto
        '
        Me.Lbl_Rata_Perfetto.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Lbl_Rata_Perfetto.ForeColor = System.Drawing.Color.Yellow
        Me.Lbl_Rata_Perfetto.Location = New System.Drawing.Point(5, 95)
        Me.Lbl_Rata_Perfetto.Size = New System.Drawing.Size(130, 15)
        Me.Lbl_Rata_Perfetto.Text = "Perfetto"
        '
        'Rata_Perfetto
        '
        Me.Rata_Perfetto.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.Rata_Perfetto.Enabled = False
        Me.Rata_Perfetto.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Rata_Perfetto.ForeColor = System.Drawing.Color.Navy
        Me.Rata_Perfetto.Location = New System.Drawing.Point(135, 89)
        Me.Rata_Perfetto.Multiline = True
        Me.Rata_Perfetto.Size = New System.Drawing.Size(95, 20)
        Me.Rata_Perfetto.Text = ""
        Me.Rata_Perfetto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label18
        '
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label18.ForeColor = System.Drawing.Color.Yellow
        Me.Label18.Location = New System.Drawing.Point(5, 73)
        Me.Label18.Size = New System.Drawing.Size(130, 15)
        Me.Label18.Text = "Rata Mensile"
        '
        'Rata_Mensile
        '
        Me.Rata_Mensile.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.Rata_Mensile.Enabled = False
        Me.Rata_Mensile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Rata_Mensile.ForeColor = System.Drawing.Color.Navy
        Me.Rata_Mensile.Location = New System.Drawing.Point(135, 68)
        Me.Rata_Mensile.Multiline = True
        Me.Rata_Mensile.Size = New System.Drawing.Size(95, 20)
        Me.Rata_Mensile.Text = ""
        Me.Rata_Mensile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label17.ForeColor = System.Drawing.Color.Yellow
        Me.Label17.Location = New System.Drawing.Point(5, 50)
        Me.Label17.Size = New System.Drawing.Size(130, 15)
        Me.Label17.Text = "Totale da Fin."
        '
        'Totale_Da_Finanziare
        '
        Me.Totale_Da_Finanziare.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.Totale_Da_Finanziare.Enabled = False
        Me.Totale_Da_Finanziare.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Totale_Da_Finanziare.ForeColor = System.Drawing.Color.Navy
        Me.Totale_Da_Finanziare.Location = New System.Drawing.Point(135, 47)
        Me.Totale_Da_Finanziare.Multiline = True
        Me.Totale_Da_Finanziare.Size = New System.Drawing.Size(95, 20)
        Me.Totale_Da_Finanziare.Text = ""
        Me.Totale_Da_Finanziare.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label16.ForeColor = System.Drawing.Color.Yellow
        Me.Label16.Location = New System.Drawing.Point(5, 30)
        Me.Label16.Size = New System.Drawing.Size(130, 15)
        Me.Label16.Text = "Spese Dossier"
        '
        'Spese_Dossier
        '
        Me.Spese_Dossier.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.Spese_Dossier.Enabled = False
        Me.Spese_Dossier.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Spese_Dossier.ForeColor = System.Drawing.Color.Navy
        Me.Spese_Dossier.Location = New System.Drawing.Point(135, 26)
        Me.Spese_Dossier.Multiline = True
        Me.Spese_Dossier.Size = New System.Drawing.Size(95, 20)
        Me.Spese_Dossier.Text = ""
        Me.Spese_Dossier.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label15.ForeColor = System.Drawing.Color.Yellow
        Me.Label15.Location = New System.Drawing.Point(5, 10)
        Me.Label15.Size = New System.Drawing.Size(130, 15)
        Me.Label15.Text = "Valore da Fin."
        '
        'Valore_Da_Finanziare
        '
        Me.Valore_Da_Finanziare.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.Valore_Da_Finanziare.Enabled = False
        Me.Valore_Da_Finanziare.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Valore_Da_Finanziare.ForeColor = System.Drawing.Color.Navy
        Me.Valore_Da_Finanziare.Location = New System.Drawing.Point(135, 5)
        Me.Valore_Da_Finanziare.Multiline = True
        Me.Valore_Da_Finanziare.Size = New System.Drawing.Size(95, 20)
        Me.Valore_Da_Finanziare.Text = ""
        Me.Valore_Da_Finanziare.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.cmdRicalcolaRata)
        Me.TabPage4.Controls.Add(Me.Label21)
        Me.TabPage4.Controls.Add(Me.Rata_Budget)
        Me.TabPage4.Controls.Add(Me.RadioButton2)
        Me.TabPage4.Controls.Add(Me.RadioButton1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 4)
        Me.TabPage4.Size = New System.Drawing.Size(232, 244)
        Me.TabPage4.Text = "App. Budget"
        '
        'cmdRicalcolaRata
        '
        Me.cmdRicalcolaRata.Location = New System.Drawing.Point(185, 10)
        Me.cmdRicalcolaRata.Size = New System.Drawing.Size(45, 40)
        Me.cmdRicalcolaRata.Text = "Trova"
        '
        'Label21
        '
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label21.ForeColor = System.Drawing.Color.Yellow
        Me.Label21.Location = New System.Drawing.Point(5, 65)
        Me.Label21.Size = New System.Drawing.Size(120, 15)
        Me.Label21.Text = "Rata Totale"
        '
        'Rata_Budget
        '
        Me.Rata_Budget.BackColor = System.Drawing.SystemColors.Info
        Me.Rata_Budget.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Rata_Budget.ForeColor = System.Drawing.Color.Navy
        Me.Rata_Budget.Location = New System.Drawing.Point(135, 60)
        Me.Rata_Budget.Size = New System.Drawing.Size(95, 20)
        Me.Rata_Budget.Text = ""
        '
        'RadioButton2
        '
        Me.RadioButton2.Checked = True
        Me.RadioButton2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.RadioButton2.Location = New System.Drawing.Point(5, 35)
        Me.RadioButton2.Size = New System.Drawing.Size(175, 15)
        Me.RadioButton2.Text = "Blocca Durata"
        '
        'RadioButton1
        '
        Me.RadioButton1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.RadioButton1.Location = New System.Drawing.Point(5, 10)
        Me.RadioButton1.Size = New System.Drawing.Size(175, 15)
        Me.RadioButton1.Text = "Blocca Anticipo"
        '
        'frmCalcoli
        '
        Me.ControlBox = False
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "Archimede"
        Me.ClientSize = New System.Drawing.Size(240, 270)

    End Sub

#End Region

End Class
