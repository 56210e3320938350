Public Class BudgetTest

    <Fact>
    Public Sub BloccaAnticipoTrovaLaDurata()
        Using form = ApriForm(), risposta As New Risposta(DialogResult.Yes)
            Pagina2(form, "Standard", "20000")
            form.TabControl1.SelectedIndex = 3
            Scrivi(form.Rata_Budget, "400")
            form.RadioButton1.Checked = True
            form.cmdRicalcolaRata.PerformClick()
            ' 387,50 a month (400 less Perfetto) repays 16.300 in 47,3 months: the next duration is 48.
            Assert.Contains("portandola a 48 mesi", risposta.Messaggi.Single())
            Assert.Equal("48 Mesi", form.Elenco_Durate.Text)
        End Using
    End Sub

    <Fact>
    Public Sub BloccaDurataTrovaLAnticipo()
        Using form = ApriForm(), risposta As New Risposta(DialogResult.Yes)
            Pagina2(form, "Standard", "20000")
            form.Elenco_Assicurazione.SelectedIndex = form.Elenco_Assicurazione.FindStringExact("Protezione Credito")
            form.TabControl1.SelectedIndex = 3
            Scrivi(form.Rata_Budget, "450")
            form.RadioButton2.Checked = True
            form.cmdRicalcolaRata.PerformClick()
            ' The insurance is 0,12 % of the amount, so each pass takes 450 less the services afresh:
            ' 420,90 for 36 months carries 13.835,41, and 0,12 % of that is 16,60.
            Assert.Contains("l'Anticipo al valore di € 6.464,59", risposta.Messaggi.Single())
            Assert.Equal("€ 6.464,59", form.Anticipo.Text)
            Assert.Equal("€ 450,00", form.Rata_Totale.Text)
        End Using
    End Sub

    <Fact>
    Public Sub FileEsciChiudeIlProgramma()
        Dim form = ApriForm()
        form.MenuItem2.PerformClick()
        Assert.True(form.IsDisposed)
    End Sub

End Class
