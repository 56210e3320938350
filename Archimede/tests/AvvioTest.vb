''' <summary>
''' Checks the form's state just after start-up. With the test rows loaded, the first dealer is
''' selected and its province, vehicle type, car lines, plan types and payment type are filled in.
''' With only the schema, the dealer list shows the not-configured text and there are no car lines.
''' </summary>
Public Class AvvioTest

    <Fact>
    Public Sub LAvvioMostraIDealerEGliElenchiDelPrimo()
        Using form = ApriForm()
            Assert.Equal(2, form.Elenco_Dealer.Items.Count)
            Assert.Equal("F020 - BIANCHI SPA", form.Elenco_Dealer.Text)
            Assert.Equal("TO", form.Elenco_Provincie.Text)
            Assert.Equal("Nuovo", form.Elenco_Nuovo_Usato.Text)
            Assert.Equal(3, form.Elenco_Car_Line.Items.Count)
            Assert.Equal("FIESTA", form.Elenco_Car_Line.Text)
            Assert.Equal(2, form.Elenco_Tipi_Piano.Items.Count)
            Assert.Equal("Finanziamento", form.Elenco_Tipi_Piano.Text)
            Assert.Equal("Bollettino", form.Elenco_Tipi_Pagamento.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SuUnDatabaseVuotoIlDealerNonEConfigurato()
        ' Only the schema script runs, so every table starts empty.
        CreaDatabase("Dati_Finanziari.sql")
        Using form As New Archimede.frmCalcoli
            form.Show()
            Assert.Equal("Dlr Non Conf.", form.Elenco_Dealer.Text)
            Assert.Equal(0, form.Elenco_Car_Line.Items.Count)
        End Using
    End Sub

End Class
