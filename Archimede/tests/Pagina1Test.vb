''' <summary>
''' Exercises the first page's cascade of lists. Choosing a dealer, car line, new-or-used type or
''' plan type refills the lists below it. Choosing a plan and a price then carries the plan's
''' default duration, down payment and fees, and the payment type's charge, onto the later pages.
''' </summary>
Public Class Pagina1Test

    <Fact>
    Public Sub IlDealerRiempieProvinciaEIPianiValidiOggi()
        Using form = ApriForm()
            ' Index 1 is the second of the two dealers in the test rows, and its province replaces
            ' the first dealer's.
            form.Elenco_Dealer.SelectedIndex = 1
            Assert.Equal("MI", form.Elenco_Provincie.Text)
            ' Commercial lines come last; FIESTA's plans are those valid today, DEFAULT preselected.
            Assert.Equal("FIESTA, FOCUS, TRANSIT", Voci(form.Elenco_Car_Line))
            Assert.Equal("Standard, Promo, Vetture, Settimana", Voci(form.Elenco_Piani))
            Assert.Equal("Promo", form.Elenco_Piani.Text)
            Assert.Equal("Bollettino, RID", Voci(form.Elenco_Tipi_Pagamento))
        End Using
    End Sub

    <Fact>
    Public Sub CarLineTipoVeicoloETipoPianoFiltranoIPiani()
        Using form = ApriForm()
            ' TRANSIT is commercial: plans for all vehicles or commercial ones.
            form.Elenco_Car_Line.SelectedIndex = 2
            Assert.Equal("Standard, Promo", Voci(form.Elenco_Piani))
            ' Index 1 of the new-or-used list adds a plan that is limited to used vehicles.
            form.Elenco_Nuovo_Usato.SelectedIndex = 1
            Assert.Equal("Standard, Promo, Solo Usato", Voci(form.Elenco_Piani))
            ' The second plan type leaves only its own plan and drops all of the finance plans.
            form.Elenco_Tipi_Piano.SelectedIndex = 1
            Assert.Equal("Leasing Easy", Voci(form.Elenco_Piani))
        End Using
    End Sub

    <Fact>
    Public Sub IlPianoEIlTipoPagamentoPortanoILoroDati()
        Using form = ApriForm()
            Pagina2(form, "Standard", "20000")
            ' DURATA_DEFAULT 36, ANT_DEF 20 %, SPE_AMM 300, the DEFAULT payment type's fee.
            Assert.Equal("36 Mesi", form.Elenco_Durate.Text)
            Assert.Equal("€ 4.000,00", form.Anticipo.Text)
            form.TabControl1.SelectedIndex = 2
            Assert.Equal("€ 300,00", form.Spese_Dossier.Text)
            Assert.Equal("Spese Boll.", form.Lbl_Rata_Tipo_Pagamento.Text)
            Assert.Equal("€ 3,50", form.Rata_Tipo_Pagamento.Text)
        End Using
    End Sub

End Class
