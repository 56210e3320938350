' Looks up service costs, registration-fee rates and plan data in the local database for the
' finance calculation form, and reacts to the user's choices in its lists and tabs. Each selection
' handler compares the new list value with the stored code, saves it, and sets a matching
' "changed" flag. Only real changes trigger the slower reloads. Those flags are read and cleared
' when tab 1 is shown, which then runs the full recalculation in a fixed order. Queries are built
' as strings and run through read-only Recordsets on xConn, and most methods share the form-level
' sQuery and rsRec. Option Compare Text makes string comparisons in this file case-insensitive.
Option Compare Text

Imports InTheHand.AdoceNet

Partial Public Class frmCalcoli
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns the COD_ZONA for a service, group and province under the current CodFin. If no row
    ''' matches, it returns 0, the default of LocCodZona. If several rows match, only the first row
    ''' is used.
    ''' </summary>
    Public Function TrovaZona(ByVal CodServizio As Long, _
                              ByVal CodGruppo As Long, _
                              ByVal CodProv As Long) As Long

        ' Stays 0 when the lookup finds nothing, so callers get 0 rather than an error.
        Dim LocCodZona As Long

        'PRENDO I DATI
        sQuery = "SELECT SERVIZI_ZONE_PROV.COD_ZONA"
        ' Builds the query in the form-level sQuery, so this overwrites any query text another
        ' method left there.
        sQuery = sQuery & " FROM SERVIZI_ZONE_PROV"
        sQuery = sQuery & " WHERE SERVIZI_ZONE_PROV.COD_GRUPPO = " & CodGruppo
        sQuery = sQuery & " AND SERVIZI_ZONE_PROV.COD_PROV = " & CodProv
        sQuery = sQuery & " AND SERVIZI_ZONE_PROV.COD_SERVIZIO = " & CodServizio
        sQuery = sQuery & " AND SERVIZI_ZONE_PROV.COD_FINANZIARIA = " & CodFin

        Dim rsCalcoli As New InTheHand.AdoceNet.Recordset
        rsCalcoli.Open(sQuery, xConn, LockType.[ReadOnly], CommandType.Text)

        ' Count is 0 when nothing matches, in which case the field is never read.
        If rsCalcoli.Count > 0 Then
            LocCodZona = rsCalcoli.Fields("COD_ZONA").Value
        End If

        ' Close and Dispose run on both paths, so the Recordset is released whether or not a row
        ' was found.
        rsCalcoli.Close()
        rsCalcoli.Dispose()

        TrovaZona = LocCodZona

    End Function

    ''' <summary>
    ''' Reports whether a service for a group has its cost split into amount bands, reading the
    ''' DIPENDE_DA_FASCIA_IMPORTO flag. It returns False when no row exists. The result is meant as
    ''' the DipendeDaFascia argument of the TrovaCostoServizio methods.
    ''' </summary>
    Public Function TrovaDatiServiziGruppi(ByVal LocCodFin As Long, _
                                           ByVal LocCodServizio As Long, _
                                           ByVal LocCodGruppo As Long) As Boolean

        Dim LocDipendeDaFascia As Boolean
        ' This local sQuery hides the form-level one, so this function leaves the shared query
        ' text untouched.
        Dim sQuery As String

        LocDipendeDaFascia = False

        'PRENDO I DATI
        sQuery = "SELECT * FROM SERVIZI_GRUPPI"
        ' The finance code comes from the LocCodFin parameter here, not from the form-level CodFin
        ' used by the other lookups.
        sQuery = sQuery & " WHERE COD_FINANZIARIA = " & LocCodFin
        sQuery = sQuery & " AND COD_SERVIZIO = " & LocCodServizio
        sQuery = sQuery & " AND COD_GRUPPO = " & LocCodGruppo


        Dim rsCalcoli As New InTheHand.AdoceNet.Recordset
        rsCalcoli.Open(sQuery, xConn, LockType.[ReadOnly], CommandType.Text)

        If rsCalcoli.Count > 0 Then
            LocDipendeDaFascia = rsCalcoli.Fields("DIPENDE_DA_FASCIA_IMPORTO").Value
        End If

        rsCalcoli.Close()
        rsCalcoli.Dispose()

        TrovaDatiServiziGruppi = LocDipendeDaFascia

    End Function


    ''' <summary>
    ''' Finds the amount or percentage of a service for a group and stores the resulting instalment
    ''' in RataPerfetto, RataManutenzione or RataAssicurazione. No duration or zone filter is
    ''' applied. A CodServizio other than the three known codes reads the table but changes no
    ''' field.
    ''' </summary>
    Public Sub TrovaCostoServizio(ByVal CodServizio As Long, _
                                  ByVal CodGruppo As Long, _
                                  ByVal DipendeDaFascia As Boolean, _
                                  ByVal Confronto As Decimal)

        ' Single precision is enough here because the percentage only feeds a result rounded to
        ' two decimals.
        Dim LocPercentuale As Single
        Dim LocImporto As Decimal

        'PRENDO I DATI
        sQuery = "SELECT SERVIZI_ZONE_GRUPPI_TASSI.PERCENTUALE,"
        sQuery = sQuery & " SERVIZI_ZONE_GRUPPI_TASSI.IMPORTO"
        sQuery = sQuery & " FROM SERVIZI_ZONE_GRUPPI_TASSI"
        sQuery = sQuery & " WHERE SERVIZI_ZONE_GRUPPI_TASSI.COD_GRUPPO = " & CodGruppo
        sQuery = sQuery & " AND SERVIZI_ZONE_GRUPPI_TASSI.COD_SERVIZIO = " & CodServizio
        sQuery = sQuery & " AND SERVIZI_ZONE_GRUPPI_TASSI.COD_FINANZIARIA = " & CodFin
        ' With amount bands, only the band whose IMPORTO_DA..IMPORTO_AL range contains Confronto
        ' is taken. For example, Confronto 12000 matches a 10000–15000 row but not a
        ' 15000.01–20000 row. Both bounds are inclusive.
        If DipendeDaFascia = True Then
            sQuery = sQuery & " AND SERVIZI_ZONE_GRUPPI_TASSI.IMPORTO_DA <= " & Convert_Save(Confronto)
            sQuery = sQuery & " AND SERVIZI_ZONE_GRUPPI_TASSI.IMPORTO_AL >= " & Convert_Save(Confronto)
        End If

        Dim rsCalcoli As New InTheHand.AdoceNet.Recordset
        rsCalcoli.Open(sQuery, xConn, LockType.[ReadOnly], CommandType.Text)

        ' With several matching rows, only the first is used. With none, both values become 0, so
        ' the selected Rata field ends up 0.
        If rsCalcoli.Count > 0 Then
            LocImporto = rsCalcoli.Fields("IMPORTO").Value
            LocPercentuale = rsCalcoli.Fields("PERCENTUALE").Value
        Else
            LocImporto = 0
            LocPercentuale = 0
        End If

        rsCalcoli.Close()
        rsCalcoli.Dispose()

        ' A fixed IMPORTO takes precedence. The percentage of cTotaleDaFinanziare is used only
        ' when IMPORTO is 0 and PERCENTUALE is positive. For example, 20000 at 1.5% gives 300.00.
        Select Case CodServizio
            Case gPerfetto
                'PERFETTO
                If LocImporto = 0 And LocPercentuale > 0 Then
                    LocImporto = Arrotonda(CSng(cTotaleDaFinanziare) * LocPercentuale / 100, 2)
                End If
                ' The amount is computed even when the checkbox is unchecked, but RataPerfetto
                ' receives it only when Ck_Perfetto is checked.
                If Ck_Perfetto.CheckState = CheckState.Checked Then
                    RataPerfetto = LocImporto
                Else
                    RataPerfetto = 0
                End If
            Case gManutenzione
                'MANUTENZIONE PROGRAMMATA
                If LocImporto = 0 And LocPercentuale > 0 Then
                    LocImporto = Arrotonda(CSng(cTotaleDaFinanziare) * LocPercentuale / 100, 2)
                End If
                RataManutenzione = LocImporto
            Case gAssicurazione
                'ASSICURAZIONI
                If LocImporto = 0 And LocPercentuale > 0 Then
                    LocImporto = Arrotonda(CSng(cTotaleDaFinanziare) * LocPercentuale / 100, 2)
                End If
                RataAssicurazione = LocImporto
        End Select


    End Sub


    ''' <summary>
    ''' Works like TrovaCostoServizio, and additionally keeps only rate rows whose LISTA_NUM_MESI
    ''' contains the form-level Durata. The matching condition comes from ListaContieneMesi. When no
    ''' row covers that duration, the chosen Rata field is set to 0.
    ''' </summary>
    Public Sub TrovaCostoServizioMesi(ByVal CodServizio As Long, _
                                      ByVal CodGruppo As Long, _
                                      ByVal DipendeDaFascia As Boolean, _
                                      ByVal Confronto As Decimal)

        Dim LocPercentuale As Single
        Dim LocImporto As Decimal

        'PRENDO I DATI
        sQuery = "SELECT SERVIZI_ZONE_GRUPPI_TASSI.PERCENTUALE,"
        sQuery = sQuery & " SERVIZI_ZONE_GRUPPI_TASSI.IMPORTO"
        sQuery = sQuery & " FROM SERVIZI_ZONE_GRUPPI_TASSI"
        sQuery = sQuery & " WHERE SERVIZI_ZONE_GRUPPI_TASSI.COD_GRUPPO = " & CodGruppo
        sQuery = sQuery & " AND SERVIZI_ZONE_GRUPPI_TASSI.COD_SERVIZIO = " & CodServizio
        sQuery = sQuery & " AND SERVIZI_ZONE_GRUPPI_TASSI.COD_FINANZIARIA = " & CodFin
        ' Durata must already hold the chosen duration, one of the months in LISTA_NUM_MESI.
        sQuery = sQuery & " AND " & ListaContieneMesi("SERVIZI_ZONE_GRUPPI_TASSI.LISTA_NUM_MESI", Durata)
        ' The optional amount band is added after the month filter, so both must match the same
        ' row.
        If DipendeDaFascia = True Then
            sQuery = sQuery & " AND SERVIZI_ZONE_GRUPPI_TASSI.IMPORTO_DA <= " & Convert_Save(Confronto)
            sQuery = sQuery & " AND SERVIZI_ZONE_GRUPPI_TASSI.IMPORTO_AL >= " & Convert_Save(Confronto)
        End If

        Dim rsCalcoli As New InTheHand.AdoceNet.Recordset
        rsCalcoli.Open(sQuery, xConn, LockType.[ReadOnly], CommandType.Text)

        If rsCalcoli.Count > 0 Then
            LocImporto = rsCalcoli.Fields("IMPORTO").Value
            LocPercentuale = rsCalcoli.Fields("PERCENTUALE").Value
        Else
            LocImporto = 0
            LocPercentuale = 0
        End If

        rsCalcoli.Close()
        rsCalcoli.Dispose()

        ' The service-specific assignment is the same as in TrovaCostoServizio. Only the selected
        ' row differs.
        Select Case CodServizio
            Case gPerfetto
                'PERFETTO
                If LocImporto = 0 And LocPercentuale > 0 Then
                    LocImporto = Arrotonda(CSng(cTotaleDaFinanziare) * LocPercentuale / 100, 2)
                End If
                If Ck_Perfetto.CheckState = CheckState.Checked Then
                    RataPerfetto = LocImporto
                Else
                    RataPerfetto = 0
                End If
            Case gManutenzione
                'MANUTENZIONE PROGRAMMATA
                If LocImporto = 0 And LocPercentuale > 0 Then
                    LocImporto = Arrotonda(CSng(cTotaleDaFinanziare) * LocPercentuale / 100, 2)
                End If
                RataManutenzione = LocImporto
            Case gAssicurazione
                'ASSICURAZIONI
                If LocImporto = 0 And LocPercentuale > 0 Then
                    LocImporto = Arrotonda(CSng(cTotaleDaFinanziare) * LocPercentuale / 100, 2)
                End If
                RataAssicurazione = LocImporto
        End Select


    End Sub


    ''' <summary>
    ''' Same lookup as TrovaCostoServizioMesi, narrowed further to one COD_ZONA, such as a zone
    ''' returned by TrovaZona. A zone with no rate row for the current Durata yields 0 for the
    ''' chosen instalment.
    ''' </summary>
    Public Sub TrovaCostoServizioMesiZona(ByVal CodServizio As Long, _
                                          ByVal CodGruppo As Long, _
                                          ByVal CodZona As Long, _
                                          ByVal DipendeDaFascia As Boolean, _
                                          ByVal Confronto As Decimal)

        Dim LocPercentuale As Single
        Dim LocImporto As Decimal

        'PRENDO I DATI
        sQuery = "SELECT SERVIZI_ZONE_GRUPPI_TASSI.PERCENTUALE,"
        sQuery = sQuery & " SERVIZI_ZONE_GRUPPI_TASSI.IMPORTO"
        sQuery = sQuery & " FROM SERVIZI_ZONE_GRUPPI_TASSI"
        sQuery = sQuery & " WHERE SERVIZI_ZONE_GRUPPI_TASSI.COD_GRUPPO = " & CodGruppo
        ' The zone filter sits alongside group, service, finance code and months, and every
        ' condition has to hold on the same row.
        sQuery = sQuery & " AND SERVIZI_ZONE_GRUPPI_TASSI.COD_ZONA = " & CodZona
        sQuery = sQuery & " AND SERVIZI_ZONE_GRUPPI_TASSI.COD_SERVIZIO = " & CodServizio
        sQuery = sQuery & " AND SERVIZI_ZONE_GRUPPI_TASSI.COD_FINANZIARIA = " & CodFin
        sQuery = sQuery & " AND " & ListaContieneMesi("SERVIZI_ZONE_GRUPPI_TASSI.LISTA_NUM_MESI", Durata)
        If DipendeDaFascia = True Then
            sQuery = sQuery & " AND SERVIZI_ZONE_GRUPPI_TASSI.IMPORTO_DA <= " & Convert_Save(Confronto)
            sQuery = sQuery & " AND SERVIZI_ZONE_GRUPPI_TASSI.IMPORTO_AL >= " & Convert_Save(Confronto)
        End If

        Dim rsCalcoli As New InTheHand.AdoceNet.Recordset
        rsCalcoli.Open(sQuery, xConn, LockType.[ReadOnly], CommandType.Text)

        If rsCalcoli.Count > 0 Then
            LocImporto = rsCalcoli.Fields("IMPORTO").Value
            LocPercentuale = rsCalcoli.Fields("PERCENTUALE").Value
        Else
            LocImporto = 0
            LocPercentuale = 0
        End If

        rsCalcoli.Close()
        rsCalcoli.Dispose()

        ' A percentage-based cost here still uses the overall cTotaleDaFinanziare; the zone
        ' affects only which row is read.
        Select Case CodServizio
            Case gPerfetto
                'PERFETTO
                If LocImporto = 0 And LocPercentuale > 0 Then
                    LocImporto = Arrotonda(CSng(cTotaleDaFinanziare) * LocPercentuale / 100, 2)
                End If
                If Ck_Perfetto.CheckState = CheckState.Checked Then
                    RataPerfetto = LocImporto
                Else
                    RataPerfetto = 0
                End If
            Case gManutenzione
                'MANUTENZIONE PROGRAMMATA
                If LocImporto = 0 And LocPercentuale > 0 Then
                    LocImporto = Arrotonda(CSng(cTotaleDaFinanziare) * LocPercentuale / 100, 2)
                End If
                RataManutenzione = LocImporto
            Case gAssicurazione
                'ASSICURAZIONI
                If LocImporto = 0 And LocPercentuale > 0 Then
                    LocImporto = Arrotonda(CSng(cTotaleDaFinanziare) * LocPercentuale / 100, 2)
                End If
                RataAssicurazione = LocImporto
        End Select

    End Sub


    ''' <summary>
    ''' Closing the form first lets its own closing logic run before the whole application is shut
    ''' down.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Me.Close()
        System.Windows.Forms.Application.Exit()
    End Sub


    ''' <summary>
    ''' Stores the new/used code and, when it really changed, sets CodNuovoUsatoCambiato so that tab
    ''' 1 recalculates later. The plan list is reloaded only if a plan type is already chosen.
    ''' </summary>
    Private Sub Elenco_Nuovo_Usato_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Elenco_Nuovo_Usato.SelectedIndexChanged

        ' Loading is checked first so that filling the lists from code does not start lookups or
        ' set change flags.
        If Loading = True Then Exit Sub

        Dim DatoCambiato As Boolean

        ' The selected item's text must convert to a number; otherwise CInt/CLng throw. The
        ' comparison is done before the assignment on the next line, which is why the old value is
        ' still available.
        DatoCambiato = (CodNuovoUsato <> CInt(Elenco_Nuovo_Usato.SelectedItem.ToString))
        CodNuovoUsato = CLng(Elenco_Nuovo_Usato.SelectedItem.ToString)
        If DatoCambiato = True Then
            CodNuovoUsatoCambiato = True
            If CodTipoPiano = 0 Then Exit Sub
            Cursor.Current = Cursors.WaitCursor
            ' DoEvents lets the wait cursor appear before the reload blocks the UI thread.
            Application.DoEvents()
            Riempi_Elenco_Piani()
            Cursor.Current = Cursors.Default
        End If

    End Sub


    ''' <summary>
    ''' A changed car line sets CodCarlineCambiato and reloads its COMMERCIALE flag into
    ''' CarLineComm. CarLineComm is reset to False first, so a car line with no row counts as
    ''' non-commercial. The plan list is refreshed if a plan type is set.
    ''' </summary>
    Private Sub Elenco_Car_Line_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Elenco_Car_Line.SelectedIndexChanged

        If Loading = True Then Exit Sub

        Dim DatoCambiato As Boolean

        DatoCambiato = (CodCarLine <> CInt(Elenco_Car_Line.SelectedItem.ToString))
        CodCarLine = CLng(Elenco_Car_Line.SelectedItem.ToString)
        If DatoCambiato = True Then
            Cursor.Current = Cursors.WaitCursor
            Application.DoEvents()
            CodCarlineCambiato = True
            CarLineComm = False
            sQuery = "SELECT COMMERCIALE "
            sQuery = sQuery & " FROM CAR_LINE"
            sQuery = sQuery & " WHERE COD_FINANZIARIA = " & CodFin
            sQuery = sQuery & " AND COD_CAR_LINE = " & CodCarLine
            rsRec = New InTheHand.AdoceNet.Recordset
            rsRec.Open(sQuery, xConn, LockType.[ReadOnly], CommandType.Text)
            If rsRec.Count > 0 Then
                CarLineComm = rsRec.Fields("COMMERCIALE").Value
            End If
            rsRec.Close()
            rsRec.Dispose()
            ' Runs after CarLineComm is updated, so Riempi_Elenco_Piani sees the new flag.
            If CodTipoPiano <> 0 Then Riempi_Elenco_Piani()
            Cursor.Current = Cursors.Default
        End If

    End Sub


    ''' <summary>
    ''' Updates the plan type and refills the plan list only when the code differs from the stored
    ''' one.
    ''' </summary>
    Private Sub Elenco_Tipi_Piano_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Elenco_Tipi_Piano.SelectedIndexChanged

        If Loading = True Then Exit Sub

        ' The flag is assigned rather than only set, so reselecting the same code puts
        ' CodTipoPianoCambiato back to False.
        CodTipoPianoCambiato = (CodTipoPiano <> CInt(Elenco_Tipi_Piano.SelectedItem.ToString))
        CodTipoPiano = CLng(Elenco_Tipi_Piano.SelectedItem.ToString)

        If CodTipoPianoCambiato = False Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()
        Riempi_Elenco_Piani()
        Cursor.Current = Cursors.Default

    End Sub


    ''' <summary>
    ''' Loads the chosen plan's parameters, including amount limits, fees, validity dates, default
    ''' down payment and duration, into form fields. Later calculations read these fields.
    ''' </summary>
    Private Sub Elenco_Piani_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Elenco_Piani.SelectedIndexChanged

        If Loading = True Then Exit Sub

        CodPianoCambiato = (CodPiano <> CInt(Elenco_Piani.SelectedItem.ToString))
        CodPiano = CLng(Elenco_Piani.SelectedItem.ToString)
        ' SettoAntDefault ends up True only when the plan actually changed; a reselection of the
        ' same plan leaves it False.
        SettoAntDefault = False

        If CodPianoCambiato = False Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()
        SettoAntDefault = True
        'PRENDO I DATI
        sQuery = "SELECT DATI_PIANI.COD_PIANO,"
        sQuery = sQuery & " DATI_PIANI.NUOVO_USATO,"
        sQuery = sQuery & " DATI_PIANI.DES_PIANO,"
        sQuery = sQuery & " DATI_PIANI.QUALI_VEICOLI,"
        sQuery = sQuery & " DATI_PIANI.SPE_AMM,"
        sQuery = sQuery & " DATI_PIANI.IMP_MIN,"
        sQuery = sQuery & " DATI_PIANI.IMP_MAX,"
        sQuery = sQuery & " DATI_PIANI.TIPO_PAGAMENTO,"
        sQuery = sQuery & " DATI_PIANI.RATA_DIFFERITA,"
        sQuery = sQuery & " DATI_PIANI.VALIDO_DAL,"
        sQuery = sQuery & " DATI_PIANI.FINO_AL,"
        sQuery = sQuery & " DATI_PIANI.ANT_MIN,"
        sQuery = sQuery & " DATI_PIANI.NOTE,"
        sQuery = sQuery & " DATI_PIANI.ANT_DEF,"
        sQuery = sQuery & " DATI_PIANI.DEFAULT,"
        sQuery = sQuery & " FINANZIARIE_DATI_PIANI.DURATA_DEFAULT"
        sQuery = sQuery & " FROM DATI_PIANI "
        sQuery = sQuery & " INNER JOIN FINANZIARIE_DATI_PIANI"
        sQuery = sQuery & " ON DATI_PIANI.COD_PIANO = FINANZIARIE_DATI_PIANI.COD_PIANO"
        sQuery = sQuery & " WHERE FINANZIARIE_DATI_PIANI.COD_FINANZIARIA = " & CodFin
        sQuery = sQuery & " AND FINANZIARIE_DATI_PIANI.TIPO_PIANO = " & CodTipoPiano
        sQuery = sQuery & " AND FINANZIARIE_DATI_PIANI.COD_PIANO = " & CodPiano
        ' TIPO_PIANO is checked on both joined tables, so the plan must have the current type in
        ' DATI_PIANI as well as in the finance company's plan list.
        sQuery = sQuery & " AND DATI_PIANI.TIPO_PIANO = " & CodTipoPiano

        rsRec = New InTheHand.AdoceNet.Recordset
        rsRec.Open(sQuery, xConn, LockType.[ReadOnly], CommandType.Text)

        If rsRec.Count > 0 Then
            NuovoUsato = rsRec.Fields("NUOVO_USATO").Value
            QualiVeicoli = rsRec.Fields("QUALI_VEICOLI").Value
            SpeseDossier = rsRec.Fields("SPE_AMM").Value
            ImpMin = rsRec.Fields("Imp_Min").Value
            ImpMax = rsRec.Fields("Imp_Max").Value
            TipoPagamento = rsRec.Fields("TIPO_PAGAMENTO").Value
            RataDifferita = rsRec.Fields("RATA_DIFFERITA").Value
            ValidoDal = rsRec.Fields("VALIDO_DAL").Value
            FinoAlPiano = rsRec.Fields("FINO_AL").Value
            AntMin = rsRec.Fields("ANT_MIN").Value
            AntDef = rsRec.Fields("ANT_DEF").Value
            ' DurataDef comes from FINANZIARIE_DATI_PIANI, so the default duration can differ per
            ' finance company for the same plan.
            DurataDef = rsRec.Fields("DURATA_DEFAULT").Value
        Else
            NuovoUsato = 0
            QualiVeicoli = 0
            SpeseDossier = 0
            ImpMin = 0
            ImpMax = 0
            TipoPagamento = 0
            RataDifferita = 0
            ValidoDal = Nothing
            FinoAlPiano = Nothing
            AntMin = 0
            AntDef = 0
            DurataDef = 0
        End If

        rsRec.Close()
        rsRec.Dispose()

        Cursor.Current = Cursors.Default

    End Sub


    ''' <summary>
    ''' Looks up the description and costs of the chosen payment type. Code 0 means no payment type:
    ''' the three fields stay empty or 0 and no query is run.
    ''' </summary>
    Private Sub Elenco_Tipi_Pagamento_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Elenco_Tipi_Pagamento.SelectedIndexChanged

        If Loading = True Then Exit Sub

        Dim DatoCambiato As Boolean

        DatoCambiato = (CodTipoPagamento <> CInt(Elenco_Tipi_Pagamento.SelectedItem.ToString))
        CodTipoPagamento = CLng(Elenco_Tipi_Pagamento.SelectedItem.ToString)

        If DatoCambiato = False Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        ' The fields are cleared before the lookup, so an unknown code also leaves them empty/0
        ' rather than holding the previous type's values.
        DesTipoPagamento = ""
        RataTipoPagamento = 0
        ImpTipoPagamentoTaeg = 0

        If CodTipoPagamento <> 0 Then
            sQuery = "SELECT * FROM TIPI_PAGAMENTO"
            sQuery = sQuery & " WHERE COD_TIPO_PAGAMENTO = " & CodTipoPagamento
            rsRec = New InTheHand.AdoceNet.Recordset
            rsRec.Open(sQuery, xConn, LockType.[ReadOnly], CommandType.Text)

            If rsRec.Count > 0 Then
                ' The short description is shown with the prefix "Spese ", for example "Spese "
                ' followed by the stored Des_Breve.
                DesTipoPagamento = "Spese " & rsRec.Fields("Des_Breve").Value
                RataTipoPagamento = rsRec.Fields("IMPORTO").Value
                ImpTipoPagamentoTaeg = rsRec.Fields("Importo_x_Taeg").Value
            End If

            rsRec.Close()
            rsRec.Dispose()

        End If

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Tab 1 builds or refreshes the durations and instalments, and tab 2 builds the summary. Any
    ''' pending change flags are cleared each time tab 1 is shown, so each change triggers at most
    ''' one recalculation.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

        If TabControl1.SelectedIndex = 1 Then
            Dim Continua As Boolean = True
            ' On the first visit the duration list is empty, so it is filled only if a plan is
            ' chosen (CodPiano > 0), followed by the totals alone.
            If Elenco_Durate.Items.Count = 0 And CodPiano > 0 Then
                Riempi_Elenco_Durate()
                ImpostaTotali()
            ElseIf Elenco_Durate.Items.Count > 0 And (CodTipoPianoCambiato = True Or CodPianoCambiato = True Or _
                                                      CodProvinciaCambiato = True Or CodNuovoUsatoCambiato = True Or _
                                                      CodCarlineCambiato = True) Then
                Cursor.Current = Cursors.WaitCursor
                Application.DoEvents()
                ' NonCalcolareRata stays True while rate, registration fee, totals and the three
                ' services are recomputed. It is cleared before the single ImpostaRate call at the
                ' end.
                NonCalcolareRata = True
                Riempi_Elenco_Durate()
                ' NonControllareDati is raised only around ImpostaTan and lowered right after, so
                ' the later steps run with it False.
                NonControllareDati = True
                ImpostaTan()
                NonControllareDati = False
                ImpostaSpeseRegistro()
                ImpostaTotali()
                ImpostaPerfetto(True, False)
                ImpostaManutenzione(True)
                ImpostaAssicurazione(True)
                NonCalcolareRata = False
                ImpostaRate()
                Cursor.Current = Cursors.Default
            End If
            CodProvinciaCambiato = False
            CodNuovoUsatoCambiato = False
            CodCarlineCambiato = False
            CodTipoPianoCambiato = False
            CodPianoCambiato = False
        ElseIf TabControl1.SelectedIndex = 2 Then
            ImpostaRiepilogo()
        End If

    End Sub

    ''' <summary>
    ''' When the duration changes, Durata is stored first because ImpostaSpeseRegistro and the
    ''' month-based cost lookups read it. The rate, fees and services are then recomputed, and
    ''' LostFocusAnticipo runs last, once NonCalcolareRata is False again.
    ''' </summary>
    Private Sub Elenco_Durate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Elenco_Durate.SelectedIndexChanged

        If Loading = True Then Exit Sub

        Dim DatoCambiato As Boolean

        DatoCambiato = (Durata <> CInt(Elenco_Durate.SelectedItem.ToString))
        Durata = CInt(Elenco_Durate.SelectedItem.ToString)
        If DatoCambiato = True Then
            Cursor.Current = Cursors.WaitCursor
            Application.DoEvents()
            NonCalcolareRata = True
            ImpostaTan()
            ImpostaSpeseRegistro()
            ' Unlike the tab 1 refresh, which passes False, here the second argument of
            ' ImpostaPerfetto is True.
            ImpostaPerfetto(True, True)
            ImpostaManutenzione(True)
            ImpostaAssicurazione(True)
            NonCalcolareRata = False
            LostFocusAnticipo()
            Cursor.Current = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Finds the registration fee for the current plan and Durata and sets IMPORTO, PERCENTUALE and
    ''' the label DesSpese. Callers must set CodFin, CodTipoPiano, CodPiano and Durata first.
    ''' </summary>
    Public Sub ImpostaSpeseRegistro()


        ' Both values are reset first, so with no matching band they stay 0 and DesSpese falls
        ' through to "Bolli".
        IMPORTO = 0
        PERCENTUALE = 0

        'PRENDO I DATI
        sQuery = "SELECT SPESE_REGISTRO_DETTAGLIO.IMPORTO,"
        sQuery = sQuery & " SPESE_REGISTRO_DETTAGLIO.PERCENTUALE"
        sQuery = sQuery & " FROM SPESE_REGISTRO_DETTAGLIO"
        sQuery = sQuery & " INNER JOIN SPESE_REGISTRO_PIANI"
        sQuery = sQuery & " ON SPESE_REGISTRO_DETTAGLIO.COD_TIPO_SPESE = SPESE_REGISTRO_PIANI.COD_TIPO_SPESE"
        sQuery = sQuery & " WHERE SPESE_REGISTRO_PIANI.COD_FINANZIARIA = " & CodFin
        sQuery = sQuery & " AND SPESE_REGISTRO_PIANI.TIPO_PIANO = " & CodTipoPiano
        sQuery = sQuery & " AND SPESE_REGISTRO_PIANI.COD_PIANO = " & CodPiano
        ' The month band is inclusive on both ends. For example, Durata 48 matches a row with
        ' DA_MESI 37 and A_MESI 60, and Durata 60 matches it too.
        sQuery = sQuery & " AND SPESE_REGISTRO_DETTAGLIO.DA_MESI <=" & Durata
        sQuery = sQuery & " AND SPESE_REGISTRO_DETTAGLIO.A_MESI >= " & Durata
        sQuery = sQuery & " AND SPESE_REGISTRO_PIANI.COD_FINANZIARIA = " & CodFin
        sQuery = sQuery & " AND SPESE_REGISTRO_PIANI.TIPO_PIANO = " & CodTipoPiano

        rsRec = New InTheHand.AdoceNet.Recordset
        rsRec.Open(sQuery, xConn, LockType.[ReadOnly], CommandType.Text)

        ' If bands overlap, only the first returned row is used.
        If rsRec.Count > 0 Then
            IMPORTO = rsRec.Fields("IMPORTO").Value
            PERCENTUALE = rsRec.Fields("PERCENTUALE").Value
        End If

        rsRec.Close()
        rsRec.Dispose()

        ' "Imposta Sost." is used only for a purely percentage-based fee. A fixed amount, both
        ' values 0 or both values set all give "Bolli".
        If IMPORTO > 0 And PERCENTUALE = 0 Then
            DesSpese = "Bolli"
        ElseIf IMPORTO = 0 And PERCENTUALE > 0 Then
            DesSpese = "Imposta Sost."
        Else
            DesSpese = "Bolli"
        End If

    End Sub


End Class
