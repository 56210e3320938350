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
            form.TabControl1.SelectedIndex = 3
            Scrivi(form.Rata_Budget, "400")
            form.RadioButton2.Checked = True
            form.cmdRicalcolaRata.PerformClick()
            ' 387,50 for 36 months carries 12.737,52: the down payment is 20.300 less that.
            Assert.Contains("l'Anticipo al valore di € 7.562,48", risposta.Messaggi.Single())
            Assert.Equal("€ 7.562,48", form.Anticipo.Text)
            Assert.Equal("€ 400,00", form.Rata_Totale.Text)
        End Using
    End Sub

    <Fact>
    Public Sub FileEsciChiudeIlProgramma()
        Dim form = ApriForm()
        form.MenuItem2.PerformClick()
        Assert.True(form.IsDisposed)
    End Sub

End Class
