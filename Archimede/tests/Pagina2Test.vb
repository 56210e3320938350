''' <summary>
''' Checks the second and third pages against the test rows. It covers how a plan and a price give
''' the durations, rate, balloon, contribution, taxes and TAEG, and how services and a shorter
''' duration change the monthly amounts. It also checks that a down payment below the minimum, or an
''' amount out of range, zeroes the rate.
''' </summary>
Public Class Pagina2Test

    <Fact>
    Public Sub PrezzoEAnticipoDannoRataContributoETaeg()
        Using form = ApriForm()
            ' Promo: 48 months at TAN 3,90, pivot 8 % from MESI_CONTRIBUTI, 0,25 % substitute tax.
            Pagina2(form, "Promo", "20000")
            Assert.Equal("12 Mesi, 24 Mesi, 36 Mesi, 48 Mesi", Voci(form.Elenco_Durate))
            Assert.Equal("48 Mesi", form.Elenco_Durate.Text)
            Assert.Equal("3,90", form.Tan.Text)
            Assert.Equal("NP", form.Elenco_Balloon.Text)
            Assert.Equal("€ 4.000,00", form.Anticipo.Text)
            ' 16.300 at 3,9 % for 48 months: 367,31; Perfetto is checked by default and costs 12,50.
            Assert.Equal("€ 379,81", form.Rata_Totale.Text)
            ' The TAEG counts the DEFAULT payment type's 3,50 on each instalment.
            Assert.Equal("5,45", form.TaegPerc.Text)
            ' Unchecking Perfetto recalculates at once, so the total falls back to the bare
            ' instalment.
            form.Ck_Perfetto.CheckState = CheckState.Unchecked
            Assert.Equal("€ 367,31", form.Rata_Totale.Text)

            form.TabControl1.SelectedIndex = 2
            ' The amount to finance is the price less the down payment, and the total adds the
            ' fees: 20.000 − 4.000 = 16.000, and 16.000 + 300 = 16.300.
            Assert.Equal("€ 16.000,00", form.Valore_Da_Finanziare.Text)
            Assert.Equal("€ 16.300,00", form.Totale_Da_Finanziare.Text)
            Assert.Equal("€ 367,31", form.Rata_Mensile.Text)
            ' With Perfetto unchecked, its row on the summary page is blank.
            Assert.Equal("", form.Rata_Perfetto.Text)
            Assert.Equal("€ 954,28", form.ContributoDlr_Riep.Text)
            Assert.Equal("Imposta Sost.", form.Lbl_Bolli.Text)
            ' Under this plan the stamp row is labelled as the substitute tax: 0,25 % of 16.300 is
            ' 40,75.
            Assert.Equal("€ 40,75", form.Spese_Bolli.Text)
            Assert.Equal("€ 367,31", form.Rata_Totale_Riep.Text)
        End Using
    End Sub

    <Fact>
    Public Sub IServiziSiPaganoPerMesiZonaEFascia()
        Using form = ApriForm()
            Pagina2(form, "Standard", "20000")
            ' Maintenance by months and zone: the dealer's province TO is zone 9 for group 6.
            form.Elenco_Manutenzione.SelectedIndex = 1
            ' Insurance by amount band: a 20.000 car falls in the band above 15.000. Group 8 follows 18.
            Assert.Equal("Non Scelta, Furto Incendio, Protezione Credito", Voci(form.Elenco_Assicurazione))
            form.Elenco_Assicurazione.SelectedIndex = 1
            form.TabControl1.SelectedIndex = 2
            ' The summary total adds the services to the instalment: 495,88 + 12,50 + 25,00 +
            ' 30,00 = 563,38.
            Assert.Equal("€ 495,88", form.Rata_Mensile.Text)
            Assert.Equal("Protezione Perfetto", form.Lbl_Rata_Perfetto.Text)
            Assert.Equal("€ 12,50", form.Rata_Perfetto.Text)
            Assert.Equal("€ 25,00", form.Rata_Manutenzione.Text)
            Assert.Equal("€ 30,00", form.Rata_Assicurazione.Text)
            Assert.Equal("€ 563,38", form.Rata_Totale_Riep.Text)
            ' Without the substitute tax, the row is labelled as stamp duty.
            Assert.Equal("Bolli", form.Lbl_Bolli.Text)
            Assert.Equal("€ 14,62", form.Spese_Bolli.Text)
            ' Standard carries no dealer contribution, so its row stays blank.
            Assert.Equal("", form.ContributoDlr_Riep.Text)
            ' 12 months re-price all of it: 1.402,88 a month, and the rows of 12 months, not of 120.
            form.TabControl1.SelectedIndex = 1
            form.Elenco_Durate.SelectedIndex = form.Elenco_Durate.FindStringExact("12 Mesi")
            form.TabControl1.SelectedIndex = 2
            Assert.Equal("€ 9,80", form.Rata_Perfetto.Text)
            Assert.Equal("€ 25,00", form.Rata_Manutenzione.Text)
            Assert.Equal("€ 16,00", form.Spese_Bolli.Text)
            ' 1.402,88 + 9,80 + 25,00 + 30,00 = 1.467,68, and maintenance stays at 25,00 for the
            ' shorter term.
            Assert.Equal("€ 1.467,68", form.Rata_Totale_Riep.Text)
        End Using
    End Sub

    <Fact>
    Public Sub LeasingMostraUnMeseInPiuEIlBalloon()
        Using form = ApriForm()
            form.Elenco_Tipi_Piano.SelectedIndex = 1
            Pagina2(form, "Leasing Easy", "20000")
            Assert.Equal("24 Mesi, 36 Mesi, 48 Mesi", Voci(form.Elenco_Durate))
            Assert.Equal("30,00 %, 25,00 %, 20,00 %", Voci(form.Elenco_Balloon))
            Assert.Equal("25,00 %", form.Elenco_Balloon.Text)
            ' 10 % down payment: 18.000 + 250 of fees; the balloon is 25 % of 18.250.
            Assert.Equal("€ 4.562,50", form.Importo_Vfg.Text)
            ' A plan with no rate row: only "ND" in the balloon list.
            form.TabControl1.SelectedIndex = 0
            ' Going back to plan type index 0 restores the finance plans, so Vetture can be
            ' picked.
            form.Elenco_Tipi_Piano.SelectedIndex = 0
            Pagina2(form, "Vetture", "20000")
            Assert.Equal("ND", Voci(form.Elenco_Balloon))
        End Using
    End Sub

    <Fact>
    Public Sub AnticipoSottoIlMinimoOImportoFuoriLimiteAzzeranoLaRata()
        Using form = ApriForm(), risposta As New Risposta(DialogResult.OK)
            Pagina2(form, "Standard", "20000")
            Scrivi(form.Anticipo, "1000")
            ' A down payment of 1.000 on a price of 20.000 is 5 %, which is under the 10 %
            ' minimum, so the rate is set to zero.
            Assert.Contains("L'Anticipo è Inferiore al 10,00 % del prezzo Chiavi in Mano!", risposta.Messaggi)
            Assert.Equal("€ 0,00", form.Rata_Totale.Text)
            ' A price of 90.000 with 20.000 down leaves 70.000 before fees, which is above the
            ' 50.000 limit.
            Scrivi(form.Valore_Vettura, "90000")
            Scrivi(form.Anticipo, "20000")
            Assert.Contains("L'Importo da Finanziare deve Essere Compreso " & vbCrLf & "tra € 1.000,00 e € 50.000,00!", risposta.Messaggi)
            Assert.Equal("€ 0,00", form.Rata_Totale.Text)
        End Using
    End Sub

End Class
