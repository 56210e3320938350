Option Compare Text

Imports InTheHand.AdoceNet
Imports Microsoft.WindowsCE.Forms

Partial Public Class frmCalcoli
    Inherits System.Windows.Forms.Form

    Public Const PsaMaschera As String = "€ #,#0.00"

    ''' <summary>
    ''' Loads the TAN row for the current plan and duration, sets the pivot rate and rebuilds the
    ''' balloon list with its default selected. If no rate row matches, TAN becomes 0 and the list
    ''' holds only "ND".
    ''' </summary>
    Sub ImpostaTan()
        'Variabili
        Dim Balloon As Single
        Dim Contatore As Integer
        Dim LastBalloon As Long
        Dim PosDef As Long

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        TassoPivotContr = 0

        PosDef = 0

        sQuery = "SELECT * FROM TASSI"
        sQuery = sQuery & " WHERE TIPO_PIANO = " & CodTipoPiano
        sQuery = sQuery & " AND COD_PIANO = " & CodPiano
        sQuery = sQuery & " AND MESI_MIN <= " & Durata
        sQuery = sQuery & " AND MESI_MAX >= " & Durata
        rsRec = New Recordset()
        rsRec.Open(sQuery, xConn, LockType.ReadOnly, CommandType.Text)
        If rsRec.Count > 0 Then
            Tan.Text = FormatNumber(rsRec.Fields("Tan").Value, 2, TriState.False, TriState.False, TriState.False)
            DesTasso = rsRec.Fields("COD_FCE").Value

            If rsRec.Fields("DIPENDE_DA_MESI").Value Then
                TassoPivotContr = TrovaContr(CodTipoPiano, CodPiano, DesTasso, Durata)
            Else
                TassoPivotContr = rsRec.Fields("TASSO_RIFERIMENTO").Value
            End If

            'Apro Balloon per Leggere Tassi
            ListaBalloon = New System.Collections.ArrayList
            ' The DataSource must be detached before Items.Clear, because a bound ComboBox does
            ' not allow direct changes to Items.
            Elenco_Balloon.DataSource = Nothing
            Elenco_Balloon.DisplayMember = ""
            Elenco_Balloon.ValueMember = ""
            Elenco_Balloon.Items.Clear()
            sQuery = "SELECT * FROM BALLOON_LEASING"
            sQuery = sQuery & " WHERE TIPO_PIANO = " & CodTipoPiano
            sQuery = sQuery & " AND COD_PIANO = " & CodPiano
            sQuery = sQuery & " AND " & ListaContieneMesi("ELENCO_MESI", Durata)

            Dim rsBalloon As New Recordset
            rsBalloon.Open(sQuery, xConn, LockType.ReadOnly, CommandType.Text)
            If rsBalloon.Count > 0 Then
                ' Kept in hundredths as a Long so it can be matched against CLng(Balloon * 100)
                ' without comparing Singles. For example, a default of 32.5 becomes 3250.
                LastBalloon = rsBalloon.Fields("BALLOON_DEFAULT").Value * 100
                ' Builds NUM_RIPETIZIONI + 1 entries, starting from BALLOON and going down in
                ' steps of VAL_RES_MENO. For example, BALLOON 40, VAL_RES_MENO 5 and
                ' NUM_RIPETIZIONI 3 give 40, 35, 30 and 25 %.
                For Contatore = rsBalloon.Fields("NUM_RIPETIZIONI").Value To 0 Step -1
                    If Contatore = rsBalloon.Fields("NUM_RIPETIZIONI").Value Then
                        Balloon = rsBalloon.Fields("BALLOON").Value
                    Else
                        Balloon = Balloon - rsBalloon.Fields("VAL_RES_MENO").Value
                    End If
                    ' Cod holds the percentage times 100 as text, for example "3500" for 35 %.
                    ListaBalloon.Add(New ArrayCombo(FormatNumber(Balloon, 2, TriState.False, TriState.False, TriState.False).ToString & " %", (Balloon * 100).ToString))
                    ' A BALLOON_DEFAULT of 0 preselects the first entry, which is the highest.
                    If LastBalloon = 0 Then
                        If Contatore = rsBalloon.Fields("NUM_RIPETIZIONI").Value Then
                            PosDef = ListaBalloon.Count - 1
                        End If
                    ElseIf LastBalloon = CLng(Balloon * 100) Then
                        PosDef = ListaBalloon.Count - 1
                    End If
                Next
            Else
                ListaBalloon.Add(New ArrayCombo("NP", "0"))
            End If
            rsBalloon.Close()
            rsBalloon.Dispose()
        Else
            ListaBalloon = New System.Collections.ArrayList
            ListaBalloon.Add(New ArrayCombo("ND", "0"))
            Tan.Text = 0
            DesTasso = ""
        End If
        rsRec.Close()
        rsRec.Dispose()

        ' Loading stays True and the index stays -1 while the list is rebound. The default
        ' position is applied only at the end, after Loading is back to False.
        Loading = True
        Elenco_Balloon.Visible = False
        Elenco_Balloon.DataSource = ListaBalloon
        Elenco_Balloon.DisplayMember = "Des"
        Elenco_Balloon.ValueMember = "Cod"
        Elenco_Balloon.SelectedIndex = -1
        Elenco_Balloon.Visible = True
        Loading = False
        Cursor.Current = Cursors.Default

        Elenco_Balloon.SelectedIndex = CInt(PosDef)
    End Sub

    'Modifica la Grafica della Maschera
    Sub LostFocusAnticipo()

        ' Zero or non-numeric input leaves cAnticipo at 0 and empties the field.
        cAnticipo = 0

        If IsNumeric(Anticipo.Text) Then
            If CDec(Anticipo.Text) <> 0 Then
                cAnticipo = CDec(Anticipo.Text)
                Anticipo.Text = Format(cAnticipo, PsaMaschera)
            Else
                Anticipo.Text = ""
            End If
        Else
            Anticipo.Text = ""
        End If

        InputPanel1.Enabled = False

        ' Totals are recomputed before the optional services and the instalments.
        ImpostaTotali()

        ImpostaPerfetto(False, False)
        ImpostaManutenzione(False)
        ImpostaAssicurazione(False)
        ImpostaRate()

    End Sub


    ''' <summary>
    ''' Paletto 1 searches for the duration that fits the budget instalment in Rata_Budget, and
    ''' Paletto 2 searches for the down payment. A budget of 0 does nothing.
    ''' </summary>
    Sub ApprossimaRataRichiesta(ByVal Paletto As Integer)
        Dim Conta As Integer
        Dim DifferenzaRate As Decimal
        Dim RataBudget As Decimal
        Dim RataRichiesta As Decimal
        Dim Lin As Integer
        Dim AnticipoRaggiunto As Double
        Dim ChiaviInMano As Decimal
        Dim DurataTrovata As Double
        Dim Risp As Integer
        Dim ValoreRataRichiesta As Decimal
        Dim ValoreRataTotale As Decimal
        Dim TassoPeriodo As Double
        Dim Tentativi As Integer
        Dim SoluzioneCalcolata As Double
        Dim LineaSel As Integer

        RataBudget = CDec(Rata_Budget.Text)

        If RataBudget = 0 Then Exit Sub

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        ' The body runs once and repeats only through Continue While in case 2.
        While 1
            RicalcoloInCorso = True
            RataBudget = CDec(Rata_Budget.Text)

            'Sottraggo al Budget Totale il Valore delle Rate Opzionali
            RataBudget = RataBudget - RataPerfetto
            RataBudget = RataBudget - RataManutenzione
            RataBudget = RataBudget - RataAssicurazione

            'Calcolo il Tasso mensile
            TassoPeriodo = Arrotonda(CDbl(Tan.Text) / 1200, 8)

            'Calcolo Val Res
            ValoreRataTotale = 0
            If Elenco_Balloon.Items.Count > 0 Then
                ' The residual value is a share of the total financed; for example, 20000 at 30 %
                ' gives 6000.
                ValoreRataTotale = cTotaleDaFinanziare * PercVfg / 100
                ValoreRataTotale = Arrotonda(ValoreRataTotale, 2)
            End If

            'Controllo se deve Gestire o meno la Rata Differita, a Partire dal 29-10-2007.
            Dim MesiDifferiti As Integer
            MesiDifferiti = 0

            Select Case Paletto
                Case 1
                    'Calcolo la Durata del Finanziamento Inserendo una Rata Richiesta
                    If RataDifferita > 0 Then
                        ' Assigning the Double quotient to an Integer rounds to even, so 45 days
                        ' gives 0 months and 75 gives 2.
                        MesiDifferiti = ((RataDifferita - 30) / 30)
                    End If

                    ' With no payments, FV only compounds the financed total over the deferred
                    ' months. For example, 20000 at 0.005 for 1 month gives 20100, and with 0
                    ' months it stays 20000.
                    ValoreRataRichiesta = FV(TassoPeriodo, MesiDifferiti, 0, -cTotaleDaFinanziare, TipoPagamento)
                    ValoreRataRichiesta = Arrotonda(ValoreRataRichiesta, 2)

                    'Modifico la Rata Richiesta
                    If ValoreRataTotale = 0 Then
                        ' NPer gives the number of months the budget instalment needs; for
                        ' example, 10000 at 0.005 with 200 a month gives about 57.7.
                        DurataTrovata = NPer(TassoPeriodo, -RataBudget, ValoreRataRichiesta, 0, TipoPagamento)
                    Else

                        Dim PvVal As Decimal

                        'Se Balloon non è Zero, allora ne calcolo il valore attuale e lo detraggo
                        'al Totale da Finanziare
                        PvVal = PV(TassoPeriodo, Durata, 0, -ValoreRataTotale, TipoPagamento)

                        PvVal = Arrotonda(Math.Abs(PvVal), 2)
                        ValoreRataRichiesta = ValoreRataRichiesta - PvVal
                        DurataTrovata = NPer(TassoPeriodo, -RataBudget, ValoreRataRichiesta, 0, TipoPagamento)

                    End If

                    'Arrotondo
                    DurataTrovata = Int(DurataTrovata)

                    'Controllo se la Durata è presente nella Lista delle Durate, in caso contrario
                    'la adeguo al primo valore Maggiore Disponibile
                    For Lin = 0 To Elenco_Durate.Items.Count - 1
                        If Lin < Elenco_Durate.Items.Count - 1 Then
                            If DurataTrovata <= CInt(Elenco_Durate.Items(Lin).ToString) Then
                                DurataTrovata = CInt(Elenco_Durate.Items(Lin).ToString)
                                LineaSel = Lin
                                Exit For
                            ElseIf DurataTrovata > CInt(Elenco_Durate.Items(Lin).ToString) And DurataTrovata <= CInt(Elenco_Durate.Items(Lin + 1).ToString) Then
                                DurataTrovata = CInt(Elenco_Durate.Items(Lin + 1).ToString)
                                LineaSel = Lin + 1
                                Exit For
                            End If
                        Else
                            DurataTrovata = CInt(Elenco_Durate.Items(Elenco_Durate.Items.Count - 1).ToString)
                            LineaSel = Lin
                        End If
                    Next

                    RicalcoloInCorso = False

                    Dim Risultato As Integer

                    Risultato = MsgBox("Il Ricalcolo Effettuato indica che l'Importo Indicato è Approssimabile " & _
                                    "se si Modifica la Durata del Finanziamento portandola a " & CStr(DurataTrovata) & " mesi!" & vbNewLine & vbNewLine & _
                                    "Vuoi Impostare la Durata Trovata?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information)
                    If Risultato = vbYes Then
                        Elenco_Durate.SelectedIndex = LineaSel
                    End If

                Case 2
                    'Calcolo il Valore dell'Anticipo Inserendo una Rata Richiesta

                    If Conta = 0 Then
                        Conta = 1
                    Else
                        Conta = Conta + 1
                    End If

                    If RataDifferita > 0 Then
                        MesiDifferiti = ((RataDifferita - 30) / 30)
                    End If

                    If ValoreRataTotale = 0 Then
                        ' This is the pass limit. Conta counts passes across Continue While, and
                        ' the search gives up only when Conta exceeds Tentativi, so 10 allows 11
                        ' passes.
                        Tentativi = 10

                        ' The PV of the budget instalment over Durata is the amount that
                        ' instalment can carry. With a positive payment, PV returns it negative,
                        ' which is why Math.Abs is applied below.
                        SoluzioneCalcolata = PV(TassoPeriodo, Durata, RataBudget, 0, TipoPagamento)

                        SoluzioneCalcolata = Arrotonda(SoluzioneCalcolata, 2)

                        If RataDifferita > 0 Then
                            'Coverta il Valore da Anticipato a Posticipato
                            SoluzioneCalcolata = PV(TassoPeriodo, MesiDifferiti, 0, -SoluzioneCalcolata, TipoPagamento)

                            SoluzioneCalcolata = Arrotonda(SoluzioneCalcolata, 2)

                        End If
                    Else
                        Tentativi = 30
                        ' Closed form for the amount whose instalments, plus a balloon of PercVfg
                        ' % of that amount, fit the budget. For example, 300 a month at 0.005 over
                        ' 36 months with 30 % gives 300 × 32.871 / 0.7506, about 13139. A
                        ' TassoPeriodo of 0 makes the annuity factor 0/0, which is NaN in Double.
                        SoluzioneCalcolata = (RataBudget * ((1 - (1 + TassoPeriodo) ^ (-1 * Durata)) / TassoPeriodo)) / (1 - PercVfg / 100 / (((1 + TassoPeriodo) ^ (Durata + 1))))

                        If RataDifferita > 0 Then
                            'Coverta il Valore da Anticipato a Posticipato
                            SoluzioneCalcolata = PV(TassoPeriodo, MesiDifferiti, 0, -SoluzioneCalcolata, TipoPagamento)

                            SoluzioneCalcolata = Arrotonda(SoluzioneCalcolata, 2)

                        End If
                    End If

                    'Arrotondo l'Anticipo Necessario

                    AnticipoRaggiunto = cValoreVettura + SpeseDossier - Math.Abs(SoluzioneCalcolata)
                    ' Down payment = car value + dossier fees − financeable amount; for example,
                    ' 15000 + 300 − 13139 = 2161.
                    AnticipoRaggiunto = Arrotonda(AnticipoRaggiunto, 2)

                    ' A zero or negative result means the budget cannot be reached, so the
                    ' previous down payment is restored and the budget is cleared.
                    If AnticipoRaggiunto > 0 Then
                        'Setto il Nuovo Valore per l'Anticipo
                        Anticipo.Text = Format(AnticipoRaggiunto, PsaMaschera)

                        'Se no errore, ricalcolo rate senza tener conto dei servizi opzionali
                        LostFocusAnticipo()

                        If Not ErroreTotFin Then
                            ' Read only after LostFocusAnticipo has run with the new down payment.
                            ChiaviInMano = Arrotonda(RataTotale, 2)

                            RataRichiesta = CDec(Rata_Budget.Text)

                            ' Only an exact match to the cent ends the search; any difference
                            ' triggers another pass.
                            DifferenzaRate = ChiaviInMano - RataRichiesta

                            'La Chiavi in Mano Raggiunta è Vicina alla Chiavi in Mano Richiesta
                            If DifferenzaRate = 0 Then

                                Risp = MsgBox("Il Ricalcolo Effettuato indica che l'Importo Indicato è Raggiungibile " & _
                                            "se si Modifica l'Anticipo al valore di " & Format(AnticipoRaggiunto, PsaMaschera) & "!" & vbNewLine & vbNewLine & _
                                            "Vuoi Mantenere l'Anticipo Trovato?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information)
                                Conta = 0
                                If Risp = vbYes Then
                                    Anticipo.Text = Format(AnticipoRaggiunto, PsaMaschera)
                                Else
                                    Anticipo.Text = Format(Back_Anticipo, PsaMaschera)
                                End If

                                RicalcoloInCorso = False
                                LostFocusAnticipo()
                            Else

                                If Conta > Tentativi Then
                                    MsgBox("La Rata Indicata non è stata trovata in " & CStr(Tentativi) & " tentativi!", MsgBoxStyle.Critical)
                                    Conta = 0
                                    RicalcoloInCorso = False
                                Else

                                    ' Repeats the whole calculation with the optional instalments
                                    ' as they stand after the new down payment.
                                    Continue While

                                End If
                            End If
                        Else
                            ' A financed amount out of range restores the previous down payment.
                            Conta = 0
                            RicalcoloInCorso = False
                            Anticipo.Text = Format(Back_Anticipo, PsaMaschera)
                            LostFocusAnticipo()

                        End If
                    Else
                        'L'Anticipo è Negativo
                        MsgBox("L'Importo non è Raggiungibile!", MsgBoxStyle.Critical)
                        Conta = 0
                        RicalcoloInCorso = False
                        Anticipo.Text = Format(Back_Anticipo, PsaMaschera)
                        LostFocusAnticipo()

                        Rata_Budget.Text = Format(0, PsaMaschera)
                    End If
            End Select

            Exit While
        End While

        Cursor.Current = Cursors.Default

    End Sub


    ''' <summary>
    ''' Recomputes the monthly instalment, the dealer contribution and the TAEG, and zeroes all
    ''' instalments when the TAEG is above the usury ceiling. Nothing happens while
    ''' cValoreDaFinanziare is 0 or less.
    ''' </summary>
    Sub CalcolaImporti()

        'Ricalcola l'Importo del Finanziamento, Taeg

        Dim ImpTaeg As Decimal
        Dim ImpVfg As Decimal
        Dim Tmp As String

        'Calcola Rata
        If cValoreDaFinanziare > 0 Then

            'Calcolo il Valore della Rata

            'the old routine calculation rate returns value with dlr value too. I have to separate this values.  
            Tmp = calcolaRata(cTotaleDaFinanziare, cImportoVfg, Me.Tan.Text, Durata, SpeseDossier, RataDifferita, TipoPagamento, TassoPivotContr)

            ' calcolaRata returns "instalment|contribution". Without a "|", the length passed to
            ' Mid would be -1 and Mid raises an error.
            RataMensile = CDec(Mid(Tmp, 1, InStr(1, Tmp, "|") - 1))
            ContrDlr = CDec(Mid(Tmp, InStr(1, Tmp, "|") + 1, Len(Tmp)))

            ' For example, 20300 financed with 300 of dossier fees gives 20000 for the TAEG.
            ImpTaeg = CDec(cTotaleDaFinanziare - SpeseDossier)

            'NOTA: SI PRESUME CHE LE SPESE DI DOSSIER NON RIENTRANO NEL TAEG; NEI CALCOLI PSA NON ERANO COMPRESE, PERTANTO PER ORA NEPPURE QUI.

            'Determino i costi da finanziare
            ImpVfg = cImportoVfg

            ' The payment-method charge is added to the balloon only when there is one, and it is
            ' also added to every instalment below.
            If ImpVfg > 0 Then ImpVfg = cImportoVfg + ImpTipoPagamentoTaeg

            If ImpTaeg > 0 And RataMensile > 0 Then

                sTaegPerc = Taeg(ImpTaeg, RataMensile + ImpTipoPagamentoTaeg, Durata, ImpVfg, RataDifferita, TipoPagamento)
                'Adesso controllo il valore raggiunto dal taeg

                If Not ConfrontaTaeg(ImpTaeg, sTaegPerc) Then
                    MsgBox("Il Finanziamento NON è Erogabile a causa del Superamento del Tasso d'Usura!", MsgBoxStyle.Critical)
                    sTaegPerc = 0
                    RataMensile = 0
                    RataPerfetto = 0
                    RataManutenzione = 0
                    RataAssicurazione = 0
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Picks the ceiling by amount band and returns False only when the TAEG is strictly above it.
    ''' For example, with limits of 5000 and 25000, 5000 uses band 1, 5000.01 and 25000 use band 2,
    ''' and 25000.01 uses band 3.
    ''' </summary>
    Function ConfrontaTaeg(ByVal totxTaeg As Decimal, ByVal TaegPerc As Single) As Boolean

        Dim Ok As Boolean
        Dim PercLimiteSuperato As Single

        Ok = True

        'Verifica il valore confrontandolo con quello mensile o trimestrale, a seconda della rata
        If totxTaeg <= ImpLimiteTaeg1 Then
            PercLimiteSuperato = PercLimiteTaeg1
        ElseIf totxTaeg > ImpLimiteTaeg2 Then
            PercLimiteSuperato = PercLimiteTaeg3
        Else
            PercLimiteSuperato = PercLimiteTaeg2
        End If

        'Adesso controllo il valore raggiunto dal taeg
        If TaegPerc > PercLimiteSuperato Then
            Ok = False
        End If

        Return Ok

    End Function

    'Si controlla qua se il valore inserito è compreso tra l'importo minimo permesso e quello massimo
    Sub ControllaDati()
        Dim impDaFin As Decimal

        ' Both values at 0 means nothing has been entered yet, so no message is shown.
        If cValoreVettura = 0 And cAnticipo = 0 Then
            'Se tutti i Dati necessari non sono inseriti, allora esce senza verificare
            Exit Sub
        End If

        ' One-shot flag: the default down payment is applied once. For example, 20000 with AntDef
        ' 10 gives 2000.
        If SettoAntDefault Then
            SettoAntDefault = False
            cAnticipo = Arrotonda(cValoreVettura * AntDef / 100, 2)
            Anticipo.Text = Format(cAnticipo, PsaMaschera)
        End If

        'controllo cValoreVettura > cAnticipo per prevenire la divisione per 0
        If cValoreVettura > cAnticipo Then
            ErroreTotFin = False
            ErroreAnticipo = False

            'Prima di tutto devo essere sicuro che il prezzo non si possa finanziare all'100 %
            'qua verifico, inoltre, se l'anticipo rientra nel range altrimenti non posso nemmeno calcolare
            'in questo modo purtroppo viene dato il valore max o min contemporaneamente, forse vale la pena toglierlo
            'visto che questo è un controllo inutile per il campo calcolato, purtroppo MS non dà la facoltà
            'di mettere un messaggio sui campi calcolati o almeno io non sono mai riuscito a vedere questa possibilità

            'valuto la percentuale di anticipo raggiunta
            If cAnticipo >= 0 And cValoreVettura > 0 Then
                ' For example, 2000 on 20000 gives 10.00.
                PercAnticipo = Arrotonda(((cAnticipo / cValoreVettura) * 100), 2)

                If PercAnticipo < AntMin Then
                    RataMensile = 0
                    sTaegPerc = 0
                    cValoreDaFinanziare = cValoreVettura - cAnticipo
                    ErroreAnticipo = True
                    MessageBox.Show("L'Anticipo è Inferiore al " & Format(AntMin, "#0.00") & " % del prezzo Chiavi in Mano!")
                End If
            End If

            'calcolo la percentuale di anticipo anche qua perchè potrebbe essere aumentato il valore dell'anticipo
            'in maniera rilevante includendo servizi ecc.. facendo così caschi nella percentuale del limite massimo
            'e sono in grado di avvisarlo senza aspettare troppo oltre
            PercAnticipo = Arrotonda(((cAnticipo / cValoreVettura) * 100), 2)

            'verifico i limiti di finanziabilità ammessi per il vfg
            impDaFin = cValoreVettura - cAnticipo + SpeseDossier
            'Se non è nel range, metto a 0 le rate e mando il messaggio dei limiti, esco subito senza correre il rischio di 
            'incappare in errori per via dei valori limiti o avanti di troppo
            If impDaFin < ImpMin Or impDaFin > ImpMax Then
                RataMensile = 0
                sTaegPerc = 0
                ErroreTotFin = True
                MsgBox("L'Importo da Finanziare deve Essere Compreso " & vbCrLf & "tra " & Format(ImpMin, PsaMaschera) & " e " & Format(ImpMax, PsaMaschera) & "!", MsgBoxStyle.Critical)
            End If
        Else
            RataMensile = 0
            sTaegPerc = 0
            ErroreTotFin = True
            MsgBox("L'Importo da Finanziare deve Essere Compreso " & vbCrLf & "tra " & Format(ImpMin, PsaMaschera) & " e " & Format(ImpMax, PsaMaschera) & "!", MsgBoxStyle.Critical)
        End If

    End Sub

    ''' <summary>
    ''' With Interroga True, rebuilds the insurance list and keeps the previous choice. With False,
    ''' prices the chosen insurance into RataAssicurazione. Service code 3 is used throughout.
    ''' </summary>
    Sub ImpostaAssicurazione(ByVal Interroga As Boolean)
        'Ricerca e visualizza la Assicurazione
        Dim xDipendeMesi As Boolean
        Dim xDipendeZona As Boolean
        Dim rsServizi As Recordset
        Dim Ser As String
        Dim xAdd As Boolean
        Dim ValZona As Long
        Dim DipendeDaFascia As Boolean
        Dim Posizione As Long

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        'Trovo la Scelta Fatta in Precedenza
        Dim CodPre As Long

        CodPre = 0
        If Elenco_Assicurazione.Items.Count > 0 Then
            ' The text of the selected item must convert to a Long.
            CodPre = CLng(Elenco_Assicurazione.SelectedItem.ToString)
        End If

        'Trovo la descrizione e il costo
        sQuery = "SELECT * FROM SERVIZI_AGGIUNTIVI"
        sQuery = sQuery & " WHERE COD_FINANZIARIA = " & CodFin
        sQuery = sQuery & " AND COD_SERVIZIO = " & gAssicurazione
        ' QUALI_VEICOLI 1 is accepted for any car line, 2 only for non-commercial lines, and 3
        ' only for commercial ones.
        If Not CarLineComm Then
            sQuery = sQuery & " AND (QUALI_VEICOLI = 1"
            sQuery = sQuery & " OR QUALI_VEICOLI = 2)"
        Else
            sQuery = sQuery & " AND (QUALI_VEICOLI = 1"
            sQuery = sQuery & " OR QUALI_VEICOLI = 3)"
        End If

        Dim rs As New Recordset

        rs.Open(sQuery, xConn, LockType.ReadOnly, CommandType.Text)
        If rs.Count > 0 Then
            Lbl_Assicurazione.Text = rs.Fields("SERVIZIO").Value
            xDipendeMesi = rs.Fields("DIPENDE_DA_MESI").Value
            xDipendeZona = rs.Fields("DIPENDE_DA_ZONA").Value
        Else
            ' If the service is missing, xDipendeMesi and xDipendeZona stay False and the
            ' flat-cost branch below is used.
            MessageBox.Show("Assicurazione: Servizio Non Trovato!")
        End If
        rs.Close()
        rs.Dispose()

        If Interroga Then
            Posizione = 0
            ListaAssicurazione = New ArrayList
            Elenco_Assicurazione.DataSource = Nothing
            Elenco_Assicurazione.DisplayMember = ""
            Elenco_Assicurazione.ValueMember = ""
            Elenco_Assicurazione.Items.Clear()

            sQuery = "SELECT COD_SERVIZIO FROM PIANI_SERVIZI_AGGIUNTIVI"
            sQuery = sQuery & " WHERE COD_SERVIZIO = " & gAssicurazione
            sQuery = sQuery & " AND COD_PIANO = " & CodPiano
            sQuery = sQuery & " AND TIPO_PIANO = " & CodTipoPiano
            sQuery = sQuery & " AND COD_FINANZIARIA = " & CodFin
            rs = New Recordset
            rs.Open(sQuery, xConn, LockType.ReadOnly, CommandType.Text)
            If rs.Count > 0 Then
                sQuery = ImpostaQueryServizi(xDipendeMesi, xDipendeZona, CodFin, CodCarLine, CodNuovoUsato, gAssicurazione, Durata)

                rsServizi = New Recordset

                rsServizi.Open(sQuery, xConn, LockType.ReadOnly, CommandType.Text)
                If rsServizi.Count > 0 Then
                    ' Entry 0 means no insurance, so a Posizione of 0 selects it.
                    ListaAssicurazione.Add(New ArrayCombo("Non Scelta", "0"))
                    Ser = ""
                    Do While Not rsServizi.EOF
                        'Se è selezionato 
                        If Ser = "" Then
                            ' Only the first row of each COD_GRUPPO gets an entry. Ser collects
                            ' the codes already added, separated by "|".
                            Ser = rsServizi.Fields("COD_GRUPPO").ToString & "|"
                            xAdd = True
                        Else
                            'Controllo se è già presente o meno
                            If InStr("|" & Ser, "|" & rsServizi.Fields("COD_GRUPPO").ToString & "|", CompareMethod.Text) > 0 Then
                                xAdd = False
                            Else
                                xAdd = True
                                Ser = Ser & rsServizi.Fields("COD_GRUPPO").ToString & "|"
                            End If
                        End If
                        If xAdd Then
                            ListaAssicurazione.Add(New ArrayCombo(rsServizi.Fields("DES_COMMERCIALE").ToString, rsServizi.Fields("COD_GRUPPO").ToString))
                            ' The previous choice is selected again only if its group is still
                            ' listed; otherwise entry 0 is selected.
                            If CodPre > 0 Then
                                If CodPre = rsServizi.Fields("COD_GRUPPO").Value Then
                                    Posizione = ListaAssicurazione.Count - 1
                                End If
                            End If
                        End If
                        rsServizi.MoveNext()
                    Loop
                Else
                    ListaAssicurazione.Add(New ArrayCombo("Non Disponibile", "0"))
                End If
                rsServizi.Close()
                rsServizi.Dispose()
            Else
                ListaAssicurazione.Add(New ArrayCombo("Non Disponibile", "0"))
            End If
            rs.Close()
            rs.Dispose()

            Loading = True
            Elenco_Assicurazione.Visible = False
            Elenco_Assicurazione.DataSource = ListaAssicurazione
            Elenco_Assicurazione.DisplayMember = "Des"
            Elenco_Assicurazione.ValueMember = "Cod"
            Elenco_Assicurazione.SelectedIndex = -1
            Elenco_Assicurazione.Visible = True
            Loading = False

            Elenco_Assicurazione.SelectedIndex = CInt(Posizione)
        Else

            'Prendo il codice dell Assicurazione Scelto
            CodPre = CLng(Elenco_Assicurazione.SelectedItem.ToString)

            If Not xDipendeMesi And Not xDipendeZona Then
                ' A code of 0 ("Non Scelta" or "Non Disponibile") or nothing to finance sets the
                ' insurance instalment to 0.
                If CodPre > 0 And cValoreDaFinanziare > 0 Then
                    'Trovo il Gruppo e lo memorizzo sulla maschera
                    DipendeDaFascia = TrovaDatiServiziGruppi(CodFin, gAssicurazione, CodPre)

                    'Cerco il Valore in MCS_VALORI del Servizio Indicato
                    TrovaCostoServizio(gAssicurazione, CodPre, DipendeDaFascia, cValoreVettura)

                Else
                    RataAssicurazione = 0
                End If
            ElseIf xDipendeMesi And Not xDipendeZona Then
                If CodPre > 0 And cValoreDaFinanziare > 0 Then
                    'Trovo il Gruppo e lo memorizzo sulla maschera
                    DipendeDaFascia = TrovaDatiServiziGruppi(CodFin, gAssicurazione, CodPre)

                    'Cerco il Valore in MCS_VALORI del Servizio Indicato
                    TrovaCostoServizioMesi(gAssicurazione, CodPre, DipendeDaFascia, cValoreVettura)
                Else
                    RataAssicurazione = 0
                End If
            ElseIf xDipendeMesi And xDipendeZona Then

                If CodPre > 0 And cValoreDaFinanziare > 0 Then
                    'Trovo il Gruppo e lo memorizzo sulla maschera
                    DipendeDaFascia = TrovaDatiServiziGruppi(CodFin, gAssicurazione, CodPre)

                    ValZona = TrovaZona(gAssicurazione, CodPre, CodProvincia)

                    'Cerco il Valore in MCS_VALORI del Servizio Indicato
                    TrovaCostoServizioMesiZona(gAssicurazione, CodPre, ValZona, DipendeDaFascia, cValoreVettura)

                Else
                    RataAssicurazione = 0
                End If
            End If

        End If

        Cursor.Current = Cursors.Default

    End Sub
End Class
