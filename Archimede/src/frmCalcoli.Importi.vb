' Works out the financing figures on the calculation form and the instalments of three optional
' services: Perfetto, Manutenzione and Assicurazione. When the vehicle value or down payment field
' loses focus, ImpostaTotali derives the amount to finance, the dossier total, the balloon and the
' stamp duty. The service routines then price each chosen service, and ImpostaRate adds up the
' monthly total. Each service routine has two modes: with Interroga True it rebuilds the choices
' from the database, and with False it prices the current choice into RataPerfetto or
' RataManutenzione. All of this shares form-level fields such as sQuery, xConn,
' cValoreDaFinanziare and the Rata* values, so ImpostaTotali must run before the service routines
' and ImpostaRate must run after them.
Option Compare Text

Imports InTheHand.AdoceNet
Imports System.Math
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Data.SqlTypes
Imports System.Data
Imports System.Data.SqlClient
Imports Archimede.Modulo_Funzioni
Imports System.Convert
Imports Archimede.Modulo_Stampe
Imports Archimede.frmCalcoli

Partial Public Class frmCalcoli
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' With Interroga True this refills Elenco_Manutenzione from the car line table and restores
    ''' the earlier selection if that group is still listed. With Interroga False it prices the
    ''' selected group through one of three cost routines, chosen by the DIPENDE_DA_MESI and
    ''' DIPENDE_DA_ZONA flags of the service.
    ''' </summary>
    Public Sub ImpostaManutenzione(ByVal Interroga As Boolean)

        Dim ElementoAttuale As Long
        Dim bPerMeseLoc As Boolean
        Dim bPerZonaLoc As Boolean


        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' DoEvents lets the wait cursor appear before the blocking queries below run.
        System.Windows.Forms.Application.DoEvents()

        ElementoAttuale = 0

        ' The current selection is kept so it can be selected again after the list is rebuilt;
        ' with an empty list it stays 0 and nothing is matched.
        If Elenco_Manutenzione.Items.Count > 0 Then
            ElementoAttuale = CLng(Elenco_Manutenzione.SelectedItem.ToString)
        End If

        'trovo la Des 
        sQuery = "SELECT * FROM SERVIZI_AGGIUNTIVI"
        sQuery = sQuery & " WHERE COD_FINANZIARIA = " & CodFin
        sQuery = sQuery & " AND COD_SERVIZIO = " & gManutenzione

        ' CarLineComm decides whether rows with QUALI_VEICOLI 3 or 2 are accepted; rows with 1 are
        ' accepted in both cases.
        If CarLineComm = False Then
            sQuery = sQuery & " AND (QUALI_VEICOLI = 1"
            sQuery = sQuery & " OR QUALI_VEICOLI = 2)"
        Else
            sQuery = sQuery & " AND (QUALI_VEICOLI = 1"
            sQuery = sQuery & " OR QUALI_VEICOLI = 3)"
        End If

        Dim rsMan As New InTheHand.AdoceNet.Recordset

        rsMan.Open(sQuery, xConn, InTheHand.AdoceNet.LockType.ReadOnly, System.Data.CommandType.Text)

        ' If no row is found, the label keeps its previous text and both flags stay False, so the
        ' service is priced as depending on neither months nor zone.
        If rsMan.Count > 0 Then
            lbl_Manutenzione.Text = rsMan.Fields("SERVIZIO").Value
            bPerMeseLoc = rsMan.Fields("DIPENDE_DA_MESI").Value
            bPerZonaLoc = rsMan.Fields("DIPENDE_DA_ZONA").Value
        End If

        rsMan.Close()
        rsMan.Dispose()

        If Interroga = True Then

            Dim iItem As Long

            iItem = 0
            ListaManutenzione = New ArrayList
            ' DataSource is cleared before Items.Clear because WinForms does not allow the Items
            ' collection to be changed while the control is data bound.
            Elenco_Manutenzione.DataSource = Nothing
            Elenco_Manutenzione.DisplayMember = ""
            Elenco_Manutenzione.ValueMember = ""
            Elenco_Manutenzione.Items.Clear()

            sQuery = "SELECT COD_SERVIZIO FROM PIANI_SERVIZI_AGGIUNTIVI"
            sQuery = sQuery & " WHERE COD_SERVIZIO = " & gManutenzione
            sQuery = sQuery & " AND COD_PIANO = " & CodPiano
            sQuery = sQuery & " AND TIPO_PIANO = " & CodTipoPiano
            sQuery = sQuery & " AND COD_FINANZIARIA = " & CodFin

            Dim rsMan1 As New InTheHand.AdoceNet.Recordset

            rsMan1.Open(sQuery, xConn, InTheHand.AdoceNet.LockType.ReadOnly, System.Data.CommandType.Text)

            ' Groups are listed only when the service is enabled for this plan and plan type;
            ' otherwise the list holds a single "Non Disponibile" entry with code 0.
            If rsMan1.Count > 0 Then
                sQuery = ImpostaQueryServizi(bPerMeseLoc, bPerZonaLoc, CodFin, CodCarLine, CodNuovoUsato, gManutenzione, Durata)

                Dim rsMan2 As New InTheHand.AdoceNet.Recordset

                rsMan2.Open(sQuery, xConn, InTheHand.AdoceNet.LockType.ReadOnly, System.Data.CommandType.Text)

                If rsMan2.Count > 0 Then
                    ' "Non Scelta" with code 0 sits at index 0, so real groups start at index 1.
                    ' For example, if the previous group 12 is the third row read, iItem becomes
                    ' 3.
                    ListaManutenzione.Add(New ArrayCombo("Non Scelta", "0"))
                    Do While rsMan2.EOF = False
                        ListaManutenzione.Add(New ArrayCombo(rsMan2.Fields("DES_COMMERCIALE").ToString, rsMan2.Fields("COD_GRUPPO").ToString))
                        If ElementoAttuale > 0 Then
                            ' Count - 1 is the index of the entry just added. If the earlier group
                            ' is not found, iItem stays 0 and the first placeholder entry is
                            ' selected.
                            If ElementoAttuale = rsMan2.Fields("COD_GRUPPO").Value Then
                                iItem = ListaManutenzione.Count - 1
                            End If
                        End If
                        rsMan2.MoveNext()
                    Loop
                Else
                    ListaManutenzione.Add(New ArrayCombo("Non Disponibile", "0"))
                End If

                rsMan2.Close()
                rsMan2.Dispose()
            Else
                ListaManutenzione.Add(New ArrayCombo("Non Disponibile", "0"))
            End If

            rsMan1.Close()
            rsMan1.Dispose()

            ' Loading stays True while the control is hidden and rebound. It is lowered before the
            ' final SelectedIndex assignment, so only that last selection happens with Loading
            ' False.
            Loading = True
            Elenco_Manutenzione.Visible = False
            Elenco_Manutenzione.DataSource = ListaManutenzione
            Elenco_Manutenzione.DisplayMember = "Des"
            Elenco_Manutenzione.ValueMember = "Cod"
            Elenco_Manutenzione.SelectedIndex = -1
            Elenco_Manutenzione.Visible = True
            Loading = False
            Elenco_Manutenzione.SelectedIndex = iItem

        Else

            Dim CodServizioLoc As Long
            Dim DipendeDaFascia As Boolean

            ' Both placeholder entries carry code 0, which leads to RataManutenzione = 0 below.
            CodServizioLoc = CLng(Elenco_Manutenzione.SelectedItem.ToString)

            ' With neither flag a flat cost is used, with months only a months-based cost, and
            ' with both the zone of CodProvincia is also used. Zone without months matches no
            ' branch, so RataManutenzione keeps its previous value.
            If Not bPerMeseLoc And Not bPerZonaLoc Then
                ' A real group and a positive amount to finance are both required, yet the cost
                ' routines are given cValoreVettura, not the financed amount.
                If CodServizioLoc > 0 And cValoreDaFinanziare > 0 Then

                    DipendeDaFascia = TrovaDatiServiziGruppi(CodFin, gManutenzione, CodServizioLoc)

                    TrovaCostoServizio(gManutenzione, CodServizioLoc, DipendeDaFascia, cValoreVettura)

                Else
                    RataManutenzione = 0
                End If

            ElseIf bPerMeseLoc And Not bPerZonaLoc Then
                If CodServizioLoc > 0 And cValoreDaFinanziare > 0 Then

                    DipendeDaFascia = TrovaDatiServiziGruppi(CodFin, gManutenzione, CodServizioLoc)
                    TrovaCostoServizioMesi(gManutenzione, CodServizioLoc, DipendeDaFascia, cValoreVettura)

                Else
                    RataManutenzione = 0
                End If

            ElseIf bPerMeseLoc And bPerZonaLoc Then
                If CodServizioLoc > 0 And cValoreDaFinanziare > 0 Then

                    Dim CodZonaLoc As Long

                    DipendeDaFascia = TrovaDatiServiziGruppi(CodFin, gManutenzione, CodServizioLoc)
                    CodZonaLoc = TrovaZona(gManutenzione, CodServizioLoc, CodProvincia)
                    TrovaCostoServizioMesiZona(gManutenzione, CodServizioLoc, CodZonaLoc, DipendeDaFascia, cValoreVettura)

                Else
                    RataManutenzione = 0
                End If
            End If

        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Follows the same two modes as ImpostaManutenzione, but Perfetto is a checkbox, not a list.
    ''' The group is the COD_GRUPPO of the first row returned and is kept in CodPerfetto. bDefault
    ''' asks for the box to be checked, except during a recalculation.
    ''' </summary>
    Public Sub ImpostaPerfetto(ByVal Interroga As Boolean, Optional ByVal bDefault As Boolean = False)

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        Dim bPerMeseLoc As Boolean
        Dim bPerZonaLoc As Boolean

        Dim vCheckPerfetto As CheckState
        vCheckPerfetto = Ck_Perfetto.CheckState

        If bDefault = True And RicalcoloInCorso = False Then
            ' The value 1 is CheckState.Checked.
            vCheckPerfetto = 1
        End If

        'trovo la Des 
        sQuery = "SELECT * FROM SERVIZI_AGGIUNTIVI"
        sQuery = sQuery & " WHERE COD_FINANZIARIA = " & CodFin
        sQuery = sQuery & " AND COD_SERVIZIO = " & gPerfetto

        If CarLineComm = False Then
            sQuery = sQuery & " AND (QUALI_VEICOLI = 1"
            sQuery = sQuery & " OR QUALI_VEICOLI = 2)"
        Else
            sQuery = sQuery & " AND (QUALI_VEICOLI = 1"
            sQuery = sQuery & " OR QUALI_VEICOLI = 3)"
        End If

        Dim rsPer As New InTheHand.AdoceNet.Recordset

        rsPer.Open(sQuery, xConn, InTheHand.AdoceNet.LockType.ReadOnly, System.Data.CommandType.Text)

        If rsPer.Count > 0 Then
            Lbl_Perfetto.Text = rsPer.Fields("SERVIZIO").Value
            bPerMeseLoc = rsPer.Fields("DIPENDE_DA_MESI").Value
            bPerZonaLoc = rsPer.Fields("DIPENDE_DA_ZONA").Value
        Else
            ' After the message, execution continues with both flags False.
            MessageBox.Show("Perfetto: Servizio Non Trovato!")
        End If

        rsPer.Close()
        rsPer.Dispose()

        If Interroga = True Then

            sQuery = "SELECT COD_SERVIZIO FROM PIANI_SERVIZI_AGGIUNTIVI"
            sQuery = sQuery & " WHERE COD_SERVIZIO = " & gPerfetto
            sQuery = sQuery & " AND COD_PIANO = " & CodPiano
            sQuery = sQuery & " AND TIPO_PIANO = " & CodTipoPiano
            sQuery = sQuery & " AND COD_FINANZIARIA = " & CodFin

            Dim rsPer2 As New InTheHand.AdoceNet.Recordset

            rsPer2.Open(sQuery, xConn, InTheHand.AdoceNet.LockType.ReadOnly, System.Data.CommandType.Text)

            Dim vNuovoStato As CheckState

            If rsPer2.Count > 0 Then
                sQuery = ImpostaQueryServizi(bPerMeseLoc, bPerZonaLoc, CodFin, CodCarLine, CodNuovoUsato, gPerfetto, Durata)

                Dim rsPer3 As New InTheHand.AdoceNet.Recordset

                rsPer3.Open(sQuery, xConn, InTheHand.AdoceNet.LockType.ReadOnly, System.Data.CommandType.Text)

                ' Only the first row is used, and because the query sorts by DES_COMMERCIALE that
                ' is the alphabetically first group.
                If rsPer3.Count > 0 Then
                    Ck_Perfetto.Enabled = True
                    CodPerfetto = rsPer3.Fields("COD_GRUPPO").Value
                    vNuovoStato = vCheckPerfetto
                Else
                    ' When no group is available, the box is disabled and unchecked and
                    ' CodPerfetto is reset to 0, so pricing later yields nothing.
                    Ck_Perfetto.Enabled = False
                    CodPerfetto = 0
                    vNuovoStato = 0
                End If

                rsPer3.Close()
                rsPer3.Dispose()
            Else
                Ck_Perfetto.Enabled = False
                CodPerfetto = 0
                vNuovoStato = 0
            End If

            rsPer2.Close()
            rsPer2.Dispose()

            ' Assigning a different state raises Ck_Perfetto_CheckStateChanged. That handler
            ' prices the service when Checked, or zeroes RataPerfetto, and then calls ImpostaRate
            ' unless NonCalcolareRata is set.
            Ck_Perfetto.CheckState = vNuovoStato

        Else

            ' Uses the same branch table as Manutenzione, but DipendeDaFascia is always passed as
            ' False and the group is CodPerfetto.
            If bPerMeseLoc = False And bPerZonaLoc = False Then
                If Ck_Perfetto.CheckState = CheckState.Checked And cValoreDaFinanziare > 0 Then
                    TrovaCostoServizio(gPerfetto, CodPerfetto, False, cValoreVettura)
                Else
                    RataPerfetto = 0
                End If
            ElseIf bPerMeseLoc = True And bPerZonaLoc = False Then
                If Ck_Perfetto.CheckState = CheckState.Checked And cValoreDaFinanziare > 0 Then
                    TrovaCostoServizioMesi(gPerfetto, CodPerfetto, False, cValoreVettura)
                Else
                    RataPerfetto = 0
                End If
            ElseIf bPerMeseLoc = True And bPerZonaLoc = True Then
                If Ck_Perfetto.CheckState = CheckState.Checked And cValoreDaFinanziare > 0 Then
                    Dim CodZonaLoc As Long
                    CodZonaLoc = TrovaZona(gPerfetto, CodPerfetto, CodProvincia)
                    TrovaCostoServizioMesiZona(gPerfetto, CodPerfetto, CodZonaLoc, False, cValoreVettura)
                Else
                    RataPerfetto = 0
                End If

            End If
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Builds the SQL that lists COD_GRUPPO and DES_COMMERCIALE of the groups valid for a car line,
    ''' service, lender, duration and vehicle type. It also leaves the text in the shared sQuery
    ''' field, and callers assign the return value to sQuery anyway.
    ''' </summary>
    Public Function ImpostaQueryServizi(ByVal locDipendeDaMesi As Boolean, ByVal locDipendeDaZona As Boolean, ByVal LocCodFin As Long, ByVal locCodCarLine As Long, ByVal locCodNuovoUsato As Integer, ByVal LocCodServizio As Long, ByVal locDurata As Long) As String

        Dim sNomeTab As String

        ' Each service code has its own car line table; the caller passes one of gPerfetto,
        ' gManutenzione or gAssicurazione.
        Select Case LocCodServizio
            Case gPerfetto
                sNomeTab = "CARLINE_PERFETTO"
            Case gManutenzione
                sNomeTab = "CARLINE_MANUTENZIONE"
            Case gAssicurazione
                sNomeTab = "CARLINE_ASSICURAZIONI"
        End Select

        sQuery = ""

        sQuery = "SELECT " & sNomeTab & ".COD_GRUPPO,"
        sQuery = sQuery & " " & sNomeTab & ".DES_COMMERCIALE"
        sQuery = sQuery & " FROM " & sNomeTab

        ' Months-dependent services are joined to the rate table, so a group is listed only if it
        ' has a rate row whose month list contains the duration.
        If locDipendeDaMesi = True Then
            sQuery = sQuery & " INNER JOIN SERVIZI_ZONE_GRUPPI_TASSI"
            sQuery = sQuery & " ON " & sNomeTab & ".COD_GRUPPO = SERVIZI_ZONE_GRUPPI_TASSI.COD_GRUPPO"
        End If

        sQuery = sQuery & " WHERE " & sNomeTab & ".COD_CAR_LINE = " & locCodCarLine
        sQuery = sQuery & " AND " & sNomeTab & ".COD_SERVIZIO = " & LocCodServizio
        sQuery = sQuery & " AND " & sNomeTab & ".COD_FINANZIARIA = " & LocCodFin
        sQuery = sQuery & " AND " & sNomeTab & ".COD_SERVIZIO = " & LocCodServizio
        sQuery = sQuery & " AND " & sNomeTab & ".COD_FINANZIARIA = " & LocCodFin
        ' Only groups whose FINO_AL is today or later are kept. The date is written between #
        ' signs in month/day/year order, whatever the device locale.
        sQuery = sQuery & " AND " & sNomeTab & ".FINO_AL >= #" & Format(Now, "MM/dd/yyyy") & "#"

        If locDipendeDaMesi = True Then
            sQuery = sQuery & " AND SERVIZI_ZONE_GRUPPI_TASSI.COD_SERVIZIO = " & LocCodServizio
            sQuery = sQuery & " AND SERVIZI_ZONE_GRUPPI_TASSI.COD_FINANZIARIA = " & LocCodFin
            ' The duration must be one of the months in LISTA_NUM_MESI; for example 36 matches a list
            ' holding 24, 36 and 48, and 6 does not.
            sQuery = sQuery & " AND " & ListaContieneMesi("SERVIZI_ZONE_GRUPPI_TASSI.LISTA_NUM_MESI", locDurata)
        End If

        'Visibilità per Tipo di Veicolo (Nuovo - Giovani - Usato)
        Select Case locCodNuovoUsato
            ' Codes 1 to 4 filter on the matching TIPO_n column; any other code adds no vehicle
            ' type filter.
            Case 1
                sQuery = sQuery & " AND " & sNomeTab & ".TIPO_1 = True"
            Case 2
                sQuery = sQuery & " AND " & sNomeTab & ".TIPO_2 = True"
            Case 3
                sQuery = sQuery & " AND " & sNomeTab & ".TIPO_3 = True"
            Case 4
                sQuery = sQuery & " AND " & sNomeTab & ".TIPO_4 = True"
        End Select

        sQuery = sQuery & " ORDER BY " & sNomeTab & ".DES_COMMERCIALE"

        Return sQuery

    End Function

    ''' <summary>
    ''' Sums the base instalment and the three service instalments into the total and shows the
    ''' balloon; with ErroreTotFin or ErroreAnticipo everything is shown as 0.
    ''' </summary>
    Public Sub ImpostaRate()

        ' Both error flags are tested again inside the Else branch, but ErroreTotFin is always
        ' False there.
        If ErroreTotFin Or ErroreAnticipo Then

            RataTotale = 0
            sTaegPerc = 0

            Rata_Totale.Text = Format(0, WelratixMaschera)
            Importo_Vfg.Text = Format(0, WelratixMaschera)

        Else
            If cValoreDaFinanziare > 0 And Not ErroreTotFin Then

                ' If Tan is not numeric, nothing is recalculated and both totals keep their
                ' previous text, but TaegPerc is still refreshed.
                If IsNumeric(Tan.Text) Then
                    CalcolaImporti()
                    RataTotale = RataMensile + RataPerfetto + RataManutenzione + RataAssicurazione
                    Rata_Totale.Text = Format(RataTotale, WelratixMaschera)
                    If cImportoVfg > 0 Then
                        ' When the balloon list has entries, one month of service instalments is
                        ' added to the balloon. For example, 5000 + 20 Perfetto + 30 Manutenzione
                        ' + 0 Assicurazione shows 5050.
                        Importo_Vfg.Text = Format((cImportoVfg + IIf(Elenco_Balloon.Items.Count = 0, 0, RataPerfetto + RataManutenzione + RataAssicurazione)), WelratixMaschera)
                    Else
                        Importo_Vfg.Text = Format(0, WelratixMaschera)
                    End If
                End If

            Else
                RataTotale = 0
                sTaegPerc = 0

                Rata_Totale.Text = Format(0, WelratixMaschera)
                Importo_Vfg.Text = Format(0, WelratixMaschera)

            End If

            ' In the zero branch sTaegPerc has just been set to 0; otherwise it shows whatever
            ' value the field holds after the calculation.
            TaegPerc.Text = Format(sTaegPerc, "#0.00")

        End If

    End Sub

    ''' <summary>
    ''' Copies the computed amounts to the summary page. Each amount is shown blank rather than as
    ''' zero when it is 0, or when there is nothing to finance.
    ''' </summary>
    Public Sub ImpostaRiepilogo()

        'Visualizzo i Dati calcolati a Schermo -------------------------------------------

        'Valore da Finanziare
        If cValoreDaFinanziare > 0 Then
            Valore_Da_Finanziare.Text = Format(cValoreDaFinanziare, WelratixMaschera)
        Else
            Valore_Da_Finanziare.Text = ""
        End If
        'Spese Dossier
        If SpeseDossier <> 0 And cTotaleDaFinanziare <> 0 Then
            Spese_Dossier.Text = Format(SpeseDossier, WelratixMaschera)
        Else
            Spese_Dossier.Text = ""
        End If
        'Totale da Finanziare
        If cTotaleDaFinanziare > 0 Then
            Totale_Da_Finanziare.Text = Format(cTotaleDaFinanziare, WelratixMaschera)
        Else
            Totale_Da_Finanziare.Text = ""
        End If
        'Rata Mensile
        If RataMensile <> 0 And cTotaleDaFinanziare <> 0 Then
            Rata_Mensile.Text = Format(RataMensile, WelratixMaschera)
        Else
            Rata_Mensile.Text = ""
        End If
        'Rata Perfetto
        Lbl_Rata_Perfetto.Text = Lbl_Perfetto.Text
        If RataPerfetto <> 0 And cTotaleDaFinanziare <> 0 Then
            Rata_Perfetto.Text = Format(RataPerfetto, WelratixMaschera)
        Else
            Rata_Perfetto.Text = ""
        End If
        'Rata Manutenzione
        Lbl_Rata_Manutenzione.Text = Trim(Lbl_Manutenzione.Text)
        If RataManutenzione <> 0 And cTotaleDaFinanziare <> 0 Then
            Rata_Manutenzione.Text = Format(RataManutenzione, WelratixMaschera)
        Else
            Rata_Manutenzione.Text = ""
        End If
        'Rata Assicurazione
        Lbl_Rata_Assicurazione.Text = Trim(Lbl_Assicurazione.Text)
        If RataAssicurazione <> 0 And cTotaleDaFinanziare <> 0 Then
            Rata_Assicurazione.Text = Format(RataAssicurazione, WelratixMaschera)
        Else
            Rata_Assicurazione.Text = ""
        End If
        'Rata Totale
        If RataTotale <> 0 And cTotaleDaFinanziare <> 0 Then
            Rata_Totale_Riep.Text = Format(RataTotale, WelratixMaschera)
        Else
            Rata_Totale_Riep.Text = ""
        End If
        'Contributo DealerRiep
        If ContrDlr <> 0 And cTotaleDaFinanziare <> 0 Then
            ContributoDlr_Riep.Text = Format(ContrDlr, WelratixMaschera)
        Else
            ContributoDlr_Riep.Text = ""
        End If
        'Rata Tipo Pagamento
        Lbl_Rata_Tipo_Pagamento.Text = DesTipoPagamento
        If RataTipoPagamento <> 0 And cTotaleDaFinanziare <> 0 Then
            Rata_Tipo_Pagamento.Text = Format(RataTipoPagamento, WelratixMaschera)
        Else
            Rata_Tipo_Pagamento.Text = ""
        End If
        ' Spese Bolli
        Lbl_Bolli.Text = DesSpese
        If SpeseBolli <> 0 And cTotaleDaFinanziare <> 0 Then
            Spese_Bolli.Text = Format(SpeseBolli, WelratixMaschera)
        Else
            Spese_Bolli.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Resets the derived totals and then rebuilds them from cValoreVettura and cAnticipo. Amounts
    ''' that are zero or negative leave them at 0, and their fields are shown blank.
    ''' </summary>
    Public Sub ImpostaTotali()

        cTotaleDaFinanziare = 0
        cImportoVfg = 0
        TotxBolli = 0
        SpeseBolli = 0

        If cValoreVettura > 0 And IsNumeric(Tan.Text) Then

            ' ControllaDati runs only with a positive vehicle value and a numeric TAN, and before
            ' cAnticipo is read below.
            ControllaDati()

        End If

        If Not RicalcoloInCorso Then
            ' The down payment is backed up only outside a recalculation, so a recalculation does
            ' not overwrite the saved value.
            Back_Anticipo = cAnticipo
        End If

        ' Example: vehicle 20000 and down payment 5000 give 15000 to finance. With SpeseDossier
        ' 300 the total is 15300, and with PercVfg 30 the balloon is 4590.
        cValoreDaFinanziare = cValoreVettura - cAnticipo

        If cValoreDaFinanziare > 0 Then
            cTotaleDaFinanziare = cValoreDaFinanziare + SpeseDossier
        End If
        If cTotaleDaFinanziare <> 0 Then
            ' The product is computed after converting the total to Single.
            cImportoVfg = Arrotonda(((ToSingle(cTotaleDaFinanziare)) * PercVfg) / 100, 2)
        End If

        If cValoreDaFinanziare > 0 Then

            TotxBolli = cValoreDaFinanziare + SpeseDossier
            ' Stamp duty is PERCENTUALE percent of the financed value plus dossier fees, plus the
            ' fixed IMPORTO; it stays 0 when there is nothing to finance.
            SpeseBolli = Arrotonda(((ToSingle(TotxBolli)) * PERCENTUALE) / 100, 2) + IMPORTO

        End If

        If cValoreVettura > 0 Then
            Valore_Vettura.Text = Format(cValoreVettura, WelratixMaschera)
        Else
            Valore_Vettura.Text = ""
        End If

        If cAnticipo > 0 Then
            Anticipo.Text = Format(cAnticipo, WelratixMaschera)
        Else
            Anticipo.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Pressing Enter moves the focus away, which raises LostFocus and so starts the recalculation.
    ''' </summary>
    Private Sub Valore_Vettura_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Valore_Vettura.KeyDown

        If e.KeyCode = System.Windows.Forms.Keys.Enter Then

            TabPage2.Focus()

        End If
    End Sub

    ''' <summary>
    ''' The value is shown as a plain number with two decimals and no grouping for editing. It is
    ''' kept in BackVeicoloContr so that LostFocus can tell whether it changed.
    ''' </summary>
    Private Sub Valore_Vettura_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Valore_Vettura.GotFocus

        BackVeicoloContr = 0

        If IsNumeric(Valore_Vettura.Text) Then
            If CDec(Valore_Vettura.Text) <> 0 Then
                Valore_Vettura.Text = FormatNumber(Valore_Vettura.Text, 2, TriState.False, TriState.False, TriState.False)
                BackVeicoloContr = CDec(Valore_Vettura.Text)
            Else
                Valore_Vettura.Text = ""
            End If
        Else
            Valore_Vettura.Text = ""
        End If

        InputPanel1.Enabled = True

    End Sub

    Private Sub Valore_Vettura_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Valore_Vettura.LostFocus

        cValoreVettura = 0

        If IsNumeric(Valore_Vettura.Text) Then
            If CDec(Valore_Vettura.Text) <> 0 Then
                ' Example: entered as 20000 and left as 22000 sets SettoAntDefault. Leaving it
                ' unchanged does not touch the flag, which keeps whatever value it had.
                If BackVeicoloContr <> CDec(Valore_Vettura.Text) Then
                    SettoAntDefault = True
                End If
                cValoreVettura = CDec(Valore_Vettura.Text)
                Valore_Vettura.Text = Format(cValoreVettura, WelratixMaschera)
            Else
                Valore_Vettura.Text = ""
            End If
        Else
            Valore_Vettura.Text = ""
        End If

        InputPanel1.Enabled = False

        ' The order matters: the totals come first because the service routines test
        ' cValoreDaFinanziare, and ImpostaRate comes last to add up the instalments they set.
        ImpostaTotali()
        ImpostaPerfetto(False)

        ImpostaManutenzione(False)
        ImpostaAssicurazione(False)
        ImpostaRate()

    End Sub

    Private Sub Anticipo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Anticipo.KeyDown

        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            ' Enter moves the focus away, which raises Anticipo_LostFocus.
            Ck_Perfetto.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Mirrors Valore_Vettura_GotFocus: the amount is shown unformatted for editing and its
    ''' starting value is kept in BackAnticipoContr.
    ''' </summary>
    Private Sub Anticipo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Anticipo.GotFocus

        BackAnticipoContr = 0

        If IsNumeric(Anticipo.Text) Then
            If CDec(Anticipo.Text) <> 0 Then
                Anticipo.Text = FormatNumber(Anticipo.Text, 2, TriState.False, TriState.False, TriState.False)
                BackAnticipoContr = CDec(Anticipo.Text)
            Else
                Anticipo.Text = ""
            End If
        Else
            Anticipo.Text = ""
        End If

        If InputPanel1.Enabled = False Then
            InputPanel1.Enabled = True
        End If

    End Sub

    Private Sub Anticipo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Anticipo.LostFocus

        ' All parsing and recalculation for the down payment is handed to LostFocusAnticipo.
        LostFocusAnticipo()

    End Sub

    Private Sub Ck_Perfetto_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ck_Perfetto.CheckStateChanged

        ' Unchecking zeroes only RataPerfetto; CodPerfetto is kept, so checking the box again can
        ' price the same group.
        If Ck_Perfetto.CheckState = CheckState.Checked Then
            ImpostaPerfetto(False)
        Else
            RataPerfetto = 0
        End If

        ' NonCalcolareRata lets callers change the box without the total being recalculated.
        If Not NonCalcolareRata Then
            ImpostaRate()
        End If

    End Sub

End Class
