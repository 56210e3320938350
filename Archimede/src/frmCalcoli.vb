' Declares the state of a finance-calculation form: ADOCE database handles, lists backing the
' combo boxes, selected codes with their change flags, and amounts for down payment, financed
' totals, monthly rates and stamp fees. Money values are Decimal and percentages are Single. The
' constructor builds the controls and then colours the four tab pages; Dispose releases the
' component container before the base form. Option Compare Text makes plain string comparisons in
' this file case-insensitive.
Option Compare Text

Imports InTheHand.AdoceNet

Partial Public Class frmCalcoli
    Inherits System.Windows.Forms.Form

#Region " Dichiarazioni "

#Region " Costanti "

    ''' <summary>
    ''' Format mask for euro amounts: a literal euro sign, thousands grouping and exactly two
    ''' decimals, so 1234.5 shows as "€ 1,234.50" under a culture that uses a comma separator.
    ''' </summary>
    Public Const WelratixMaschera As String = "€ #,#0.00"

    'Gestione Campi
    Public Const gPerfetto As Integer = 1
    Public Const gManutenzione As Integer = 2
    Public Const gAssicurazione As Integer = 3

#End Region

#Region " Limiti Taeg "

    ''' <summary>
    ''' Two amount thresholds held as Decimal alongside three percentages held as Single; all are
    ''' Public, so code outside the form can read or set them, and they stay zero until assigned.
    ''' </summary>
    Public ImpLimiteTaeg1 As Decimal, ImpLimiteTaeg2 As Decimal
    Public PercLimiteTaeg1 As Single, PercLimiteTaeg2 As Single, PercLimiteTaeg3 As Single

#End Region

    'Utilizzato per il database
    Dim BaseDati As String = ApplicationPath() & "\" & "Dati_Finanziari.cdb"
    ''' <summary>
    ''' ADOCE connection and recordset shared by the whole form; the database path in BaseDati comes
    ''' from a field initializer, so ApplicationPath() is evaluated each time a form instance is
    ''' constructed.
    ''' </summary>
    Dim xConn As Connection
    Dim rsRec As Recordset
    Dim Loading As Boolean     'Loading Form
    Dim sQuery As String

    'Utilizzate come riferimento nelle combo (array con valori della combo)
    Dim ListaDlr As ArrayList                   'Lista Dealer
    ''' <summary>
    ''' Like ListaDlr, these lists are only declared here and stay Nothing until an instance is
    ''' assigned, so they must be created before any item is added or read.
    ''' </summary>
    Dim ListaProvincie As ArrayList
    Dim ListaNuovoUsato As ArrayList            'Lista Nuovo Usato
    Dim ListaCarLine As ArrayList               'Lista Car Line
    Dim ListaTipiPiano As ArrayList             'Lista Tipi Piani
    Dim ListaPiani As ArrayList                 'Lista Piani
    Dim ListaTipiPagamento As ArrayList         'Lista Tipi Pagamento
    Dim ListaDurate As ArrayList                'Lista Durate
    Dim ListaBalloon As ArrayList               'Lista Balloon
    Dim ListaManutenzione As ArrayList
    Dim ListaAssicurazione As ArrayList

    'Variabili Comuni
    Dim Scelta As Integer
    ''' <summary>
    ''' Both error flags start False; nothing in this file sets them.
    ''' </summary>
    Dim ErroreTotFin As Boolean, ErroreAnticipo As Boolean
    ''' <summary>
    ''' Long in VB.NET is 64-bit.
    ''' </summary>
    Dim CodFin As Long

    'Variabili di Supporto 2

    Dim CodDlr As Long, ProvDlr As String
    ''' <summary>
    ''' Each selected code is paired with a Boolean change flag; codes start at zero and flags at
    ''' False.
    ''' </summary>
    Dim CodProvincia As Long, CodProvinciaCambiato As Boolean
    Dim CodNuovoUsato As Long, CodNuovoUsatoCambiato As Boolean
    Dim CodCarLine As Long, CodCarlineCambiato As Boolean
    Dim CarLineComm As Boolean
    Dim CodTipoPiano As Long, CodTipoPianoCambiato As Boolean
    Dim CodPiano As Long, CodPianoCambiato As Boolean
    Dim CodTipoPagamento As Long
    ''' <summary>
    ''' Both flags default to False.
    ''' </summary>
    Dim NonCalcolareRata As Boolean, NonControllareDati As Boolean
    Dim Durata As Integer
    Dim DesTasso As String, TassoPivotContr As Single

    'Calcolo Vfg
    Dim PercVfg As Single

    'Variabili Supporto
    Dim DesSpese As String, IMPORTO As Decimal, PERCENTUALE As Single
    ''' <summary>
    ''' Default False, like every Boolean field here.
    ''' </summary>
    Dim RicalcoloInCorso As Boolean, SettoAntDefault As Boolean

    'CODICE SEMPRE VALIDO
    Dim NuovoUsato As Integer, QualiVeicoli As Long

    'Variabile Spese Dossier
    Dim SpeseDossier As Decimal

    'Variabili Anticipi
    Dim ImpMin As Decimal, ImpMax As Decimal, TipoPagamento As Integer
    ''' <summary>
    ''' ValidoDal and FinoAlPiano are typed Object, so they can hold a date, a number, Nothing or
    ''' DBNull; callers must check the runtime type before converting.
    ''' </summary>
    Dim RataDifferita As Integer
    Dim ValidoDal As Object, FinoAlPiano As Object
    ''' <summary>
    ''' Minimum and default down payment are Single while ImpMin and ImpMax are Decimal, so mixing
    ''' them in arithmetic converts between binary and decimal precision.
    ''' </summary>
    Dim AntMin As Single, AntDef As Single, DurataDef As Long

    'Veicolo Base
    Dim BackVeicoloContr As Decimal, cValoreVettura As Decimal
    ''' <summary>
    ''' Back_Anticipo and BackAnticipoContr sit next to BackVeicoloContr and cValoreVettura as
    ''' further Decimal amounts, all zero until assigned.
    ''' </summary>
    Dim Back_Anticipo As Decimal, BackAnticipoContr As Decimal

    'Variabili Pannello Anticipo
    Dim visPannelloAnticipo As Boolean
    ''' <summary>
    ''' Decimal working values, zero until assigned.
    ''' </summary>
    Dim cAnticipo As Decimal, cImportoVfg As Decimal
    Dim cValoreDaFinanziare As Decimal, cTotaleDaFinanziare As Decimal

    'Variabile Tipi Pagamento
    Dim DesTipoPagamento As String
    ''' <summary>
    ''' RataTipoPagamento and ImpTipoPagamentoTaeg are Decimal, while DesTipoPagamento is a String
    ''' that starts as Nothing.
    ''' </summary>
    Dim RataTipoPagamento As Decimal, ImpTipoPagamentoTaeg As Decimal

    'Variabili di Supporto
    Dim PercAnticipo As Single
    ''' <summary>
    ''' Single, as are the other percentages in this form.
    ''' </summary>
    Dim sTaegPerc As Single

    'Riepilogo 

    'Contributo Dealer
    Dim ContrDlr As Decimal

    'Rata 
    Dim RataMensile As Decimal, RataPerfetto As Decimal, CodPerfetto As Long       'Rata Mensile con Perfetto
    ''' <summary>
    ''' Each rate is paired with a Long code of its own.
    ''' </summary>
    Dim RataManutenzione As Decimal, CodManutenzione As Long 'Rata Mensile con Manutenzione
    Dim RataAssicurazione As Decimal, CodAssicurazione As Long                      'Rata Mensile con Assicurazione
    Dim RataTotale As Decimal 'Rata Mensile TOTALE con Perfetto, Manutenzione e Assicurazione

    'Spese Bolli
    Dim TotxBolli As Decimal, SpeseBolli As Decimal

    ''' <summary>
    ''' Declared WithEvents outside the designer region, so their events can still be bound with
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

#End Region

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' MyBase.New must run first so the base form exists before InitializeComponent creates the
    ''' controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        TabPage1.BackColor = Color.SteelBlue
        ' The four tab pages only exist after InitializeComponent, so the colours are set
        ' afterwards; all four get the same SteelBlue.
        TabPage2.BackColor = Color.SteelBlue
        TabPage3.BackColor = Color.SteelBlue
        TabPage4.BackColor = Color.SteelBlue

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Child components are disposed only on an explicit Dispose call, not on finalization,
        ' since disposing is False in that case.
        If disposing Then
            ' The container can be Nothing if no component was ever added to it.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is always disposed, whatever the value of disposing.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.Container

    ''' <summary>
    ''' WithEvents lets handlers in this class attach with Handles clauses and follow reassignment
    ''' of the field.
    ''' </summary>
    Friend WithEvents Elenco_Dealer As System.Windows.Forms.ComboBox
    Friend WithEvents Elenco_Provincie As System.Windows.Forms.ComboBox
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents Elenco_Nuovo_Usato As System.Windows.Forms.ComboBox
    Friend WithEvents Elenco_Car_Line As System.Windows.Forms.ComboBox
    Friend WithEvents Elenco_Tipi_Piano As System.Windows.Forms.ComboBox
    Friend WithEvents Elenco_Piani As System.Windows.Forms.ComboBox
    Friend WithEvents Elenco_Tipi_Pagamento As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Elenco_Durate As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Plain TextBox fields; their content is text, so any amount read from one must be parsed
    ''' before use.
    ''' </summary>
    Friend WithEvents Tan As System.Windows.Forms.TextBox
    Friend WithEvents Elenco_Balloon As System.Windows.Forms.ComboBox
    Friend WithEvents Importo_Vfg As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Totale_Da_Finanziare As System.Windows.Forms.TextBox
    Friend WithEvents Spese_Dossier As System.Windows.Forms.TextBox
    Friend WithEvents Valore_Da_Finanziare As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Perfetto As System.Windows.Forms.Label
    Friend WithEvents Rata_Totale As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Rata_Mensile As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Soft input panel from the Windows CE forms library, used for on-screen text entry on the
    ''' device.
    ''' </summary>
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Rata_Perfetto As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Ck_Perfetto As System.Windows.Forms.CheckBox
    Friend WithEvents Lbl_Manutenzione As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Anticipo As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Lbl_Rata_Perfetto As System.Windows.Forms.Label
    Friend WithEvents cmdRicalcolaRata As System.Windows.Forms.Button
    Friend WithEvents Rata_Budget As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Rata_Manutenzione As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Lbl_Rata_Assicurazione As System.Windows.Forms.Label
    Friend WithEvents Lbl_Assicurazione As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Lbl_Rata_Tipo_Pagamento As System.Windows.Forms.Label
    Friend WithEvents Elenco_Assicurazione As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Vehicle value field; cValoreVettura holds the same quantity as a Decimal.
    ''' </summary>
    Friend WithEvents Valore_Vettura As System.Windows.Forms.TextBox
    Friend WithEvents TaegPerc As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Bolli As System.Windows.Forms.Label
    Friend WithEvents ContributoDlr_Riep As System.Windows.Forms.TextBox
    Friend WithEvents Spese_Bolli As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Read-only state is not set in this file, so these summary boxes accept typing unless
    ''' configured elsewhere.
    ''' </summary>
    Friend WithEvents Rata_Totale_Riep As System.Windows.Forms.TextBox
    Friend WithEvents Rata_Tipo_Pagamento As System.Windows.Forms.TextBox
    Friend WithEvents Rata_Assicurazione As System.Windows.Forms.TextBox
    Friend WithEvents Elenco_Manutenzione As System.Windows.Forms.ComboBox
    Friend WithEvents Rata_Manutenzione As System.Windows.Forms.TextBox

#End Region

End Class
