Public Class RegoleTest

    <Fact>
    Public Sub CalcolaRataConESenzaBalloonDifferimentoEPivot()
        ' 16.300 at 6 % over 36 months, payments at period end.
        Assert.Equal("495,88|0", Archimede.calcolaRata(16300, 0, 6, 36, 300, 0, 0, 0))
        ' A 4.000 balloon one month after the last instalment is worth 3.325,95 today.
        Assert.Equal("394,7|0", Archimede.calcolaRata(16300, 4000, 6, 36, 300, 0, 0, 0))
        ' 90 days of deferral: two months of interest on the instalment.
        Assert.Equal("500,85|0", Archimede.calcolaRata(16300, 0, 6, 36, 300, 90, 0, 0))
        ' Payments at period start.
        Assert.Equal("493,41|0", Archimede.calcolaRata(16300, 0, 6, 36, 300, 0, 1, 0))
        ' A pivot rate below the TAN leaves no dealer contribution; above it the shortfall shows.
        Assert.Equal("495,88|0", Archimede.calcolaRata(16300, 0, 6, 36, 300, 0, 0, 3))
        Assert.Equal("367,31|954,28", Archimede.calcolaRata(16300, 0, 3.9, 48, 300, 0, 0, 8))
    End Sub

    <Fact>
    Public Sub TaegPerPagamentoPosticipatoEAnticipato()
        Assert.Equal(8.1!, Archimede.Taeg(16000, 500, 36, 0, 0, Archimede.gRataPosticipata))
        Assert.Equal(8.6!, Archimede.Taeg(16000, 500, 36, 0, 0, Archimede.gRataAnticipata))
    End Sub

    <Fact>
    Public Sub ConfrontaTaegSceglieLaFasciaPerImporto()
        Using form As New Archimede.frmCalcoli
            form.ImpLimiteTaeg1 = 5000 : form.ImpLimiteTaeg2 = 25000
            form.PercLimiteTaeg1 = 20 : form.PercLimiteTaeg2 = 18 : form.PercLimiteTaeg3 = 15
            Assert.True(form.ConfrontaTaeg(5000, 20))
            Assert.False(form.ConfrontaTaeg(5000, 20.01))
            Assert.True(form.ConfrontaTaeg(5000.01, 18))
            Assert.False(form.ConfrontaTaeg(25000, 18.01))
            Assert.True(form.ConfrontaTaeg(25000.01, 15))
            Assert.False(form.ConfrontaTaeg(25000.01, 15.01))
        End Using
    End Sub

End Class
