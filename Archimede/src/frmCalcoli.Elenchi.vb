' Fills the form's chained drop-down lists from the database connection xConn and keeps the chosen
' codes in shared fields. On load, Inizializza opens the connection, reads the rate limits from
' SETUP_DLR and fills the dealer list. Choosing a dealer looks up its financing code and province,
' then refills the province, new/used, car line, plan type and payment type lists. Each
' Riempi_Elenco_ routine rebuilds its list the same way: it detaches the data source, runs a
' query, binds ArrayCombo items by Des/Cod while Loading is True, and then sets the real
' selection. The queries share sQuery, all but TrovaContr share rsRec, and Option Compare Text
' makes the string comparisons here ignore case.
Option Compare Text
Imports System.ComponentModel
Imports InTheHand.AdoceNet
Partial Public Class frmCalcoli
    Inherits System.Windows.Forms.Form

    Private Sub frmCalcoli_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' All list loading starts here, and Inizializza must run before any list handler because
        ' every query in these routines goes through the connection it opens.
        Inizializza()
    End Sub


    Private Sub Elenco_Dealer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Elenco_Dealer.SelectedIndexChanged
        ' Loading is True while a list is being rebound, so selection changes caused by binding
        ' are ignored here. Only the final selection, set after binding, is handled.
        If Loading = True Then Exit Sub
        Dim CambiatoDLR As Boolean
        ' The comparison is made before CodDlr is overwritten, so selecting the same dealer again
        ' skips the whole requery and refill below.
        CambiatoDLR = CodDlr <> CType(Elenco_Dealer.SelectedItem.ToString, Integer)
        CodDlr = CType(Elenco_Dealer.SelectedItem.ToString, Long)
        If CambiatoDLR = True Then
            Cursor.Current = Cursors.WaitCursor
            ' DoEvents lets the wait cursor appear before the database work blocks the UI thread.
            Application.DoEvents()

            ' These are reset first so that a dealer with no DLR_CONF row leaves CodFin at 0 and
            ' ProvDlr empty. The car line, plan type and payment type lists then show their
            ' placeholders, and the province list loads with its first entry selected.
            CodFin = 0
            ProvDlr = ""

            sQuery = "SELECT DLR_CONF.COD_FINANZIARIA,"
            sQuery = sQuery & " DLR_CONF.COD_DLR,"
            sQuery = sQuery & " DLR_CONF.PROV_DLR"
            sQuery = sQuery & " FROM DLR_CONF"
            sQuery = sQuery & " WHERE DLR_CONF.COD_DLR = " & CodDlr
            rsRec = New Recordset
            rsRec.Open(sQuery, xConn, LockType.ReadOnly, CommandType.Text)
            ' If several configuration rows match the dealer, only the first one is read.
            If rsRec.Count > 0 Then
                CodFin = CType(rsRec.Fields("COD_FINANZIARIA").ToString, Long)
                ProvDlr = rsRec.Fields("PROV_DLR").ToString
            End If
            rsRec.Close()
            rsRec.Dispose()

            ' Every refill below reads CodDlr, CodFin or ProvDlr as set above, and each one ends
            ' by selecting an entry, which can fire that list's own change handler.
            Riempi_Elenco_Provincie()
            Riempi_Elenco_Nuovo_Usato()
            Riempi_Elenco_Car_Line()
            Riempi_Elenco_Tipi_Piano()
            Riempi_Elenco_Tipi_Pagamento()

            Cursor.Current = Cursors.Default
        End If
    End Sub


    Private Sub Elenco_Provincie_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Elenco_Provincie.SelectedIndexChanged
        If Loading = True Then Exit Sub
        ' The flag is computed before CodProvincia is overwritten, because the comparison needs
        ' the old code.
        CodProvinciaCambiato = CodProvincia <> CType(Elenco_Provincie.SelectedItem.ToString, Long)
        CodProvincia = CType(Elenco_Provincie.SelectedItem.ToString, Long)
    End Sub


    ''' <summary>
    ''' This is the entry point: it runs the form's message loop, and the form's Load event then
    ''' calls Inizializza.
    ''' </summary>
    Public Shared Sub Main()
        Application.Run(New frmCalcoli)
    End Sub


    Private Sub Inizializza()
        Cursor.Current = Cursors.WaitCursor
        ' Only the creation of the Connection object is guarded. On a Win32Exception the message
        ' is shown and the application exits without opening the database.
        Try
            xConn = New Connection
        Catch ex As Win32Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
            Application.Exit()
            Exit Sub
        End Try
        xConn.Open(BaseDati)

        ' Reads the first SETUP_DLR row, which holds two amount thresholds as Decimal and three
        ' percentage limits as Single. If there is no row, the five fields keep whatever values
        ' they already hold.
        sQuery = "SELECT LIMITE_1, LIMITE_2, TAEG_MAX_1, TAEG_MAX_2, TAEG_MAX_3 FROM SETUP_DLR"
        rsRec = New Recordset
        rsRec.Open(sQuery, xConn, LockType.ReadOnly, CommandType.Text)
        If rsRec.Count > 0 Then
            ImpLimiteTaeg1 = CType(rsRec.Fields("LIMITE_1").Value, Decimal)
            ImpLimiteTaeg2 = CType(rsRec.Fields("LIMITE_2").Value, Decimal)
            PercLimiteTaeg1 = CType(rsRec.Fields("TAEG_MAX_1").Value, Single)
            PercLimiteTaeg2 = CType(rsRec.Fields("TAEG_MAX_2").Value, Single)
            PercLimiteTaeg3 = CType(rsRec.Fields("TAEG_MAX_3").Value, Single)
        End If
        rsRec.Close()
        rsRec.Dispose()

        ' Filling the dealer list ends by selecting index 0. That fires
        ' Elenco_Dealer_SelectedIndexChanged, which cascades into all the other lists when that
        ' dealer's code differs from CodDlr.
        Riempi_Elenco_Dlr()

        Cursor.Current = Cursors.Default
    End Sub


    Private Sub Riempi_Elenco_Provincie()
        Cursor.Current = Cursors.WaitCursor
        ' Scelta ends as the index of the province whose SIGLA equals the dealer's ProvDlr, or 0
        ' when none matches.
        Scelta = 0
        ListaProvincie = New ArrayList
        ' DataSource must be cleared before Items.Clear, because a ComboBox bound to a data source
        ' does not allow its Items to be changed directly.
        Elenco_Provincie.DataSource = Nothing
        Elenco_Provincie.DisplayMember = ""
        Elenco_Provincie.ValueMember = ""
        Elenco_Provincie.Items.Clear()
        ' Without a dealer, the only entry offered is an ND placeholder with code 0.
        If CodDlr = 0 Then
            ListaProvincie.Add(New ArrayCombo("ND", "0"))
        Else
            sQuery = " SELECT PROVINCIE.COD_PROV, PROVINCIE.SIGLA"
            sQuery = sQuery & " from PROVINCIE"
            sQuery = sQuery & " ORDER BY PROVINCIE.SIGLA"
            rsRec = New Recordset
            rsRec.Open(sQuery, xConn, LockType.ReadOnly, CommandType.Text)
            If rsRec.Count > 0 Then
                Do While rsRec.EOF = False
                    ListaProvincie.Add(New ArrayCombo(rsRec.Fields("SIGLA").ToString, rsRec.Fields("COD_PROV").ToString))
                    If ProvDlr = rsRec.Fields("SIGLA").ToString Then
                        Scelta = ListaProvincie.Count - 1
                    End If
                    rsRec.MoveNext()
                Loop
            End If
            rsRec.Close()
            rsRec.Dispose()
        End If

        ' Binding while Loading is True stops the handler from reacting to the automatic selection
        ' made when DataSource is assigned. Forcing the index to -1 makes the final assignment,
        ' made after Loading is reset, a real index change, so SelectedIndexChanged fires for the
        ' intended province.
        Loading = True
        Elenco_Provincie.Visible = False
        Elenco_Provincie.DataSource = ListaProvincie
        Elenco_Provincie.DisplayMember = "Des"
        Elenco_Provincie.ValueMember = "Cod"
        Elenco_Provincie.SelectedIndex = -1
        Elenco_Provincie.Visible = True
        Loading = False

        Cursor.Current = Cursors.Default

        Elenco_Provincie.SelectedIndex = Scelta
    End Sub


    Private Sub Riempi_Elenco_Durate()
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        Scelta = 0
        Dim Count As Integer
        Dim Max As Integer
        Dim Min As Integer
        Dim Step_Mesi As Integer
        Dim ScMese As Integer
        Dim ScMeseSel As Integer
        Dim MeseSel As Integer = 0

        ScMese = 0
        ScMeseSel = 0

        ' The current duration is read before the list is rebuilt so that the same month count can
        ' be selected again afterwards. MeseSel stays 0 when the list is filled for the first
        ' time.
        If Elenco_Durate.Items.Count > 0 Then
            MeseSel = CInt(Elenco_Durate.SelectedItem.ToString)
        End If

        ListaDurate = New ArrayList
        Elenco_Durate.DataSource = Nothing
        Elenco_Durate.DisplayMember = ""
        Elenco_Durate.ValueMember = ""
        Elenco_Durate.Items.Clear()

        ' Durations depend on both the plan type and the plan, so if either is missing only an ND
        ' placeholder is shown.
        If (CodTipoPiano = 0) Or (CodPiano = 0) Then
            ListaDurate.Add(New ArrayCombo("ND", "0"))
        Else
            sQuery = "SELECT * FROM TASSI"
            sQuery = sQuery & " WHERE TIPO_PIANO = " & CodTipoPiano
            sQuery = sQuery & " AND COD_PIANO = " & CodPiano
            sQuery = sQuery & " ORDER BY MESI_MIN"
            rsRec = New Recordset
            rsRec.Open(sQuery, xConn, LockType.ReadOnly, CommandType.Text)
            If rsRec.Count > 0 Then
                Do While rsRec.EOF = False
                    ' Each TASSI row gives a range from MESI_MIN to MESI_MAX walked in STEP_MESI
                    ' steps; for example, 12, 36 and 12 yield 12, 24 and 36. A step of 0 is
                    ' changed to 1 so the For loop can advance, and the Exit For below stops it
                    ' after the first value, so such a row adds only MESI_MIN.
                    Step_Mesi = CInt(rsRec.Fields("STEP_MESI").Value)
                    If Step_Mesi = 0 Then Step_Mesi = 1
                    Min = CInt(rsRec.Fields("MESI_MIN").Value)
                    Max = CInt(rsRec.Fields("MESI_MAX").Value)

                    For Count = Min To Max Step Step_Mesi
                        ' Plan type 1 shows the month count as it is stored. Type 2 shows one
                        ' month more than the stored code, so code 24 is displayed as 25 Mesi. Any
                        ' other plan type adds no entries.
                        If CodTipoPiano = 1 Then
                            ListaDurate.Add(New ArrayCombo(Count.ToString & " Mesi", Count.ToString))
                        ElseIf CodTipoPiano = 2 Then
                            ListaDurate.Add(New ArrayCombo((Count + 1).ToString & " Mesi", Count.ToString))
                        End If

                        ' These matches compare against the stored code, not the displayed month
                        ' count, and when several values match, the last one wins.
                        If DurataDef = Count Then
                            ScMese = ListaDurate.Count - 1
                        End If
                        If MeseSel = Count Then
                            ScMeseSel = ListaDurate.Count - 1
                        End If

                        If rsRec.Fields("STEP_MESI").Value = 0 Then Exit For
                    Next
                    rsRec.MoveNext()
                Loop
            Else
                ' A plan with no TASSI rows gets an ND placeholder.
                ListaDurate.Add(New ArrayCombo("ND", "0"))
            End If
            rsRec.Close()
            rsRec.Dispose()
        End If

        Loading = True
        Elenco_Durate.Visible = False
        Elenco_Durate.DataSource = ListaDurate
        Elenco_Durate.DisplayMember = "Des"
        Elenco_Durate.ValueMember = "Cod"
        Elenco_Durate.SelectedIndex = -1
        Elenco_Durate.Visible = True
        Loading = False

        Cursor.Current = Cursors.Default

        ' A duration chosen before the rebuild takes priority over DurataDef, but only when it
        ' lands after index 0. Otherwise the DurataDef index is used, and that index is 0 when
        ' DurataDef matches nothing either.
        If ScMeseSel > 0 Then
            Scelta = ScMeseSel
        Else
            Scelta = ScMese
        End If
        Elenco_Durate.SelectedIndex = Scelta
    End Sub


    Private Sub Riempi_Elenco_Nuovo_Usato()
        Cursor.Current = Cursors.WaitCursor
        ListaNuovoUsato = New ArrayList
        Elenco_Nuovo_Usato.DataSource = Nothing
        Elenco_Nuovo_Usato.DisplayMember = ""
        Elenco_Nuovo_Usato.ValueMember = ""
        Elenco_Nuovo_Usato.Items.Clear()

        ' Unlike the other dependent lists, the new/used entries do not depend on the dealer or
        ' the financing code, so the whole table is always read, ordered by code.
        sQuery = "SELECT * FROM NUOVO_USATO"
        sQuery = sQuery & " ORDER BY COD_NUOVOUSATO"
        rsRec = New Recordset
        rsRec.Open(sQuery, xConn, LockType.ReadOnly, CommandType.Text)
        If rsRec.Count > 0 Then
            Do While rsRec.EOF = False
                ListaNuovoUsato.Add(New ArrayCombo(rsRec.Fields("DES").ToString, rsRec.Fields("COD_NUOVOUSATO").ToString))
                rsRec.MoveNext()
            Loop
        End If
        rsRec.Close()
        rsRec.Dispose()

        Loading = True
        Elenco_Nuovo_Usato.Visible = False
        Elenco_Nuovo_Usato.DataSource = ListaNuovoUsato
        Elenco_Nuovo_Usato.DisplayMember = "Des"
        Elenco_Nuovo_Usato.ValueMember = "Cod"
        Elenco_Nuovo_Usato.SelectedIndex = -1
        Elenco_Nuovo_Usato.Visible = True
        Loading = False

        Cursor.Current = Cursors.Default

        ' The first entry is always selected once binding is done, so the handler sees index 0
        ' after every dealer change.
        Elenco_Nuovo_Usato.SelectedIndex = 0
    End Sub


    Private Sub Riempi_Elenco_Car_Line()
        Cursor.Current = Cursors.WaitCursor
        ListaCarLine = New ArrayList
        Elenco_Car_Line.DataSource = Nothing
        Elenco_Car_Line.DisplayMember = ""
        Elenco_Car_Line.ValueMember = ""
        Elenco_Car_Line.Items.Clear()

        ' Without a financing code, the only entry offered is a placeholder with code 0.
        If CodFin = 0 Then
            ListaCarLine.Add(New ArrayCombo("Scegli la Car Line...", "0"))
        Else
            sQuery = "SELECT COD_CAR_LINE, DES_COMMERCIALE, COMMERCIALE "
            sQuery = sQuery & " FROM CAR_LINE"
            sQuery = sQuery & " WHERE COD_FINANZIARIA = " & CodFin
            ' Access stores True as -1, so COMMERCIALE DESC puts the other car lines before the
            ' commercial ones, each alphabetical by description.
            sQuery = sQuery & " ORDER BY COMMERCIALE DESC, DES_COMMERCIALE"
            rsRec = New Recordset
            rsRec.Open(sQuery, xConn, LockType.ReadOnly, CommandType.Text)
            If rsRec.Count > 0 Then
                Do While rsRec.EOF = False
                    ListaCarLine.Add(New ArrayCombo(rsRec.Fields("DES_COMMERCIALE").ToString, rsRec.Fields("COD_CAR_LINE").ToString))
                    rsRec.MoveNext()
                Loop
            End If
            rsRec.Close()
            rsRec.Dispose()
        End If

        Loading = True
        Elenco_Car_Line.Visible = False
        Elenco_Car_Line.DataSource = ListaCarLine
        Elenco_Car_Line.DisplayMember = "Des"
        Elenco_Car_Line.ValueMember = "Cod"
        Elenco_Car_Line.SelectedIndex = -1
        Elenco_Car_Line.Visible = True
        Loading = False

        Cursor.Current = Cursors.Default

        Elenco_Car_Line.SelectedIndex = 0
    End Sub


    Private Sub Riempi_Elenco_Dlr()
        Cursor.Current = Cursors.WaitCursor
        ListaDlr = New ArrayList

        sQuery = "SELECT DLR_CONF.COD_DLR,"
        sQuery = sQuery & " DLR_CONF.COD_DLR_FCE,"
        sQuery = sQuery & " DLR_CONF.RG_DLR,"
        sQuery = sQuery & " DLR_CONF.PROV_DLR,"
        sQuery = sQuery & " MARCHE.MARCA"
        sQuery = sQuery & " FROM DLR_CONF"
        sQuery = sQuery & " INNER JOIN MARCHE"
        sQuery = sQuery & " ON DLR_CONF.COD_MARCA = MARCHE.COD_MARCA"
        sQuery = sQuery & " ORDER BY DLR_CONF.RG_DLR"
        rsRec = New Recordset
        rsRec.Open(sQuery, xConn, LockType.ReadOnly, CommandType.Text)
        If rsRec.Count > 0 Then
            Do While rsRec.EOF = False
                ' Each entry shows COD_DLR_FCE and RG_DLR joined by a dash but carries COD_DLR as
                ' its code. The inner join leaves out any dealer whose COD_MARCA has no MARCHE
                ' row.
                ListaDlr.Add(New ArrayCombo(rsRec.Fields("COD_DLR_FCE").ToString & " - " & rsRec.Fields("RG_DLR").ToString, rsRec.Fields("COD_DLR").ToString))
                rsRec.MoveNext()
            Loop
        Else
            ' When no dealer is configured, a placeholder with code 0 stands in, and the dependent
            ' lists test for that zero code.
            ListaDlr.Add(New ArrayCombo("Dlr Non Conf.", "0"))
        End If

        rsRec.Close()
        rsRec.Dispose()

        Loading = True
        Elenco_Dealer.Visible = False
        Elenco_Dealer.DataSource = ListaDlr
        Elenco_Dealer.DisplayMember = "Des"
        Elenco_Dealer.ValueMember = "Cod"
        Elenco_Dealer.SelectedIndex = -1
        Elenco_Dealer.Visible = True
        Loading = False

        Cursor.Current = Cursors.Default

        Elenco_Dealer.SelectedIndex = 0
    End Sub


    Private Sub Riempi_Elenco_Tipi_Pagamento()
        Cursor.Current = Cursors.WaitCursor
        ListaTipiPagamento = New ArrayList
        Elenco_Tipi_Pagamento.DataSource = Nothing
        Elenco_Tipi_Pagamento.DisplayMember = ""
        Elenco_Tipi_Pagamento.ValueMember = ""
        Elenco_Tipi_Pagamento.Items.Clear()

        ' Payment types come from one shared table, so the financing code only decides whether the
        ' list is filled from the database or given a placeholder.
        If CodFin = 0 Then
            ListaTipiPagamento.Add(New ArrayCombo("Scegli il Tipo di Piano...", "0"))
        Else
            sQuery = "SELECT * FROM TIPI_PAGAMENTO"
            sQuery = sQuery & " ORDER BY Default;"
            rsRec = New Recordset
            rsRec.Open(sQuery, xConn, LockType.ReadOnly, CommandType.Text)
            If rsRec.Count > 0 Then
                Do While rsRec.EOF = False
                    ListaTipiPagamento.Add(New ArrayCombo(rsRec.Fields("TIPO_PAGAMENTO").ToString, rsRec.Fields("COD_TIPO_PAGAMENTO").ToString))
                    rsRec.MoveNext()
                Loop
            End If
            rsRec.Close()
            rsRec.Dispose()
        End If

        Loading = True
        Elenco_Tipi_Pagamento.Visible = False
        Elenco_Tipi_Pagamento.DataSource = ListaTipiPagamento
        Elenco_Tipi_Pagamento.DisplayMember = "Des"
        Elenco_Tipi_Pagamento.ValueMember = "Cod"
        Elenco_Tipi_Pagamento.SelectedIndex = -1
        Elenco_Tipi_Pagamento.Visible = True
        Loading = False

        Cursor.Current = Cursors.Default

        Elenco_Tipi_Pagamento.SelectedIndex = 0
    End Sub


    Private Sub Riempi_Elenco_Tipi_Piano()
        Cursor.Current = Cursors.WaitCursor
        ListaTipiPiano = New ArrayList
        Elenco_Tipi_Piano.DataSource = Nothing
        Elenco_Tipi_Piano.DisplayMember = ""
        Elenco_Tipi_Piano.ValueMember = ""
        Elenco_Tipi_Piano.Items.Clear()

        ' Only the active plan types of the dealer's financing company are listed, in their ORDINE
        ' order.
        If CodFin = 0 Then
            ListaTipiPiano.Add(New ArrayCombo("Scegli il Tipo di Piano...", "0"))
        Else
            sQuery = "SELECT FINANZIARIE_TIPI_PIANO.TIPO_PIANO,"
            sQuery = sQuery & " FINANZIARIE_TIPI_PIANO.DES_x_FINANZIARIA"
            sQuery = sQuery & " FROM FINANZIARIE_TIPI_PIANO"
            sQuery = sQuery & " WHERE FINANZIARIE_TIPI_PIANO.COD_FINANZIARIA = " & CodFin
            sQuery = sQuery & " AND FINANZIARIE_TIPI_PIANO.ATTIVO = True"
            sQuery = sQuery & " ORDER BY FINANZIARIE_TIPI_PIANO.ORDINE;"
            rsRec = New Recordset
            rsRec.Open(sQuery, xConn, LockType.ReadOnly, CommandType.Text)
            If rsRec.Count > 0 Then
                Do While rsRec.EOF = False
                    ListaTipiPiano.Add(New ArrayCombo(rsRec.Fields("DES_x_FINANZIARIA").ToString, rsRec.Fields("TIPO_PIANO").ToString))
                    rsRec.MoveNext()
                Loop
            End If
            rsRec.Close()
            rsRec.Dispose()
        End If

        Loading = True
        Elenco_Tipi_Piano.Visible = False
        Elenco_Tipi_Piano.DataSource = ListaTipiPiano
        Elenco_Tipi_Piano.DisplayMember = "Des"
        Elenco_Tipi_Piano.ValueMember = "Cod"
        Elenco_Tipi_Piano.SelectedIndex = -1
        Elenco_Tipi_Piano.Visible = True
        Loading = False

        Cursor.Current = Cursors.Default

        Elenco_Tipi_Piano.SelectedIndex = 0
    End Sub


    Private Sub Riempi_Elenco_Piani()
        Cursor.Current = Cursors.WaitCursor
        Scelta = 0
        ListaPiani = New ArrayList
        Elenco_Piani.DataSource = Nothing
        Elenco_Piani.DisplayMember = ""
        Elenco_Piani.ValueMember = ""
        Elenco_Piani.Items.Clear()
        ' A plan needs a dealer, a financing company, a car line and a plan type, so if any of
        ' these codes is 0 only a placeholder is listed.
        If (CodDlr = 0) Or (CodFin = 0) Or (CodCarLine = 0) Or (CodTipoPiano = 0) Then
            ListaPiani.Add(New ArrayCombo("Scegli il Piano...", "0"))
        Else
            sQuery = "SELECT DLR_CARLINE_PIANI.COD_PIANO,"
            sQuery = sQuery & " DLR_CARLINE_PIANI.DES_PIANO,"
            sQuery = sQuery & " DLR_CARLINE_PIANI.DEFAULT"
            sQuery = sQuery & " FROM DLR_CARLINE_PIANI"
            sQuery = sQuery & " INNER JOIN DATI_PIANI"
            sQuery = sQuery & " ON DLR_CARLINE_PIANI.COD_PIANO = DATI_PIANI.COD_PIANO"
            sQuery = sQuery & " WHERE DLR_CARLINE_PIANI.COD_FINANZIARIA = " & CodFin
            sQuery = sQuery & " AND DLR_CARLINE_PIANI.TIPO_PIANO = " & CodTipoPiano
            sQuery = sQuery & " AND DLR_CARLINE_PIANI.COD_CAR_LINE = " & CodCarLine
            sQuery = sQuery & " AND DLR_CARLINE_PIANI.COD_DLR = " & CodDlr
            sQuery = sQuery & " AND DATI_PIANI.TIPO_PIANO = " & CodTipoPiano
            ' A CodNuovoUsato of 1 to 4 requires the matching TIPO_n flag on the plan, and any
            ' other value adds no new/used filter.
            Select Case CodNuovoUsato
                Case 1
                    sQuery = sQuery & " AND DATI_PIANI.TIPO_1 = True"
                Case 2
                    sQuery = sQuery & " AND DATI_PIANI.TIPO_2 = True"
                Case 3
                    sQuery = sQuery & " AND DATI_PIANI.TIPO_3 = True"
                Case 4
                    sQuery = sQuery & " AND DATI_PIANI.TIPO_4 = True"
            End Select
            ' Only plans that are valid today are kept. The date is written between # delimiters,
            ' which Access SQL reads in month/day/year order.
            sQuery = sQuery & " AND DATI_PIANI.VALIDO_DAL <= #" & Format(Now(), "MM/dd/yyyy") & "#"
            sQuery = sQuery & " AND DATI_PIANI.FINO_AL >= #" & Format(Now(), "MM/dd/yyyy") & "#"
            ' QUALI_VEICOLI 1 is accepted for every car line, 2 only when CarLineComm is False,
            ' and 3 only when it is True.
            If CarLineComm = False Then
                sQuery = sQuery & " AND (DATI_PIANI.QUALI_VEICOLI = 1"
                sQuery = sQuery & " OR DATI_PIANI.QUALI_VEICOLI = 2)"
            Else
                sQuery = sQuery & " AND (DATI_PIANI.QUALI_VEICOLI = 1"
                sQuery = sQuery & " OR DATI_PIANI.QUALI_VEICOLI = 3)"
            End If
            sQuery = sQuery & " ORDER BY DLR_CARLINE_PIANI.NUOVO_USATO,"
            sQuery = sQuery & " DLR_CARLINE_PIANI.ORDINE_PIANO,"
            sQuery = sQuery & " DLR_CARLINE_PIANI.DES_PIANO"
            rsRec = New Recordset
            rsRec.Open(sQuery, xConn, LockType.ReadOnly, CommandType.Text)
            If rsRec.Count > 0 Then
                Do While rsRec.EOF = False
                    ListaPiani.Add(New ArrayCombo(rsRec.Fields("DES_PIANO").ToString, rsRec.Fields("COD_PIANO").ToString))
                    ' The row flagged DEFAULT becomes the starting selection. If several rows are
                    ' flagged the last one wins, and if none is flagged the first plan is
                    ' selected.
                    If CBool(rsRec.Fields("DEFAULT").Value) = True Then Scelta = ListaPiani.Count - 1
                    rsRec.MoveNext()
                Loop
            Else
                ' When all the codes are set but no plan matches, the list shows Non Disponibile
                ' with code 0, distinct from the placeholder above.
                ListaPiani.Add(New ArrayCombo("Non Disponibile", "0"))
            End If
            rsRec.Close()
            rsRec.Dispose()
        End If

        Loading = True
        Elenco_Piani.Visible = False
        Elenco_Piani.DataSource = ListaPiani
        Elenco_Piani.DisplayMember = "Des"
        Elenco_Piani.ValueMember = "Cod"
        Elenco_Piani.SelectedIndex = -1
        Elenco_Piani.Visible = True
        Loading = False

        Cursor.Current = Cursors.Default

        Elenco_Piani.SelectedIndex = Scelta

    End Sub


    ''' <summary>
    ''' Looks up TASSO_RIFERIMENTO in MESI_CONTRIBUTI by plan type, plan, COD_FCE and month count,
    ''' and returns 0 when no row matches. If several rows match, the first row's value is returned.
    ''' </summary>
    Public Function TrovaContr(ByVal LocTipoPiano As Long, ByVal LocCodPiano As Long, ByVal LocCodFce As String, ByVal LocNumMesi As Long) As Single
        Dim contr As Single = 0
        ' A local recordset is used so that a caller still looping over the shared rsRec keeps its
        ' position, although sQuery is still overwritten.
        Dim rsRecContr As Recordset
        sQuery = "SELECT * FROM MESI_CONTRIBUTI"
        sQuery = sQuery & " WHERE TIPO_PIANO = " & LocTipoPiano
        sQuery = sQuery & " AND COD_PIANO = " & LocCodPiano
        ' LocCodFce is the only text value, so embedded apostrophes are doubled to keep the literal
        ' intact. The numeric Long parameters are concatenated directly.
        sQuery = sQuery & " AND COD_FCE = '" & Replace(LocCodFce, "'", "''") & "'"
        sQuery = sQuery & " AND NUM_MESI = " & LocNumMesi
        rsRecContr = New Recordset
        rsRecContr.Open(sQuery, xConn, LockType.ReadOnly, CommandType.Text)
        If rsRecContr.Count > 0 Then
            contr = CType(rsRecContr.Fields("TASSO_RIFERIMENTO").Value, Single)
        End If
        rsRecContr.Close()
        rsRecContr.Dispose()
        Return contr
    End Function

End Class
