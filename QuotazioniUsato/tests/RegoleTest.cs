/*
 * Checks the pricing rules and helpers directly. It covers expected km computed by months or from
 * a registration period in the test database, the km coefficient lookup, the km adjustment, the
 * text formatting helpers, where the database is looked for, and what the edition date gives once
 * Settings is emptied.
 */
using System;
using it.priradex.pda.data;
using it.priradex.pda.utils;
using it.priradex.pda.Tordavik.QuotazioniUsato;
using Xunit;

public class RegoleTest
{
	[Fact]
	public void KmTeoriciPerAnzianitaEPerPeriodo()
	{
		// 12.000 km a year for 30 months: 12.000 + 11.400 + 6 months at 90 %.
		Assert.Equal(28800, Quotazione4R.KmTeoriciTotaliEsatto(12000, 30));
		// Under a year, the expected km are prorated: 5 months of 12.000 a year gives 5.000.
		Assert.Equal(5000, Quotazione4R.KmTeoriciTotaliEsatto(12000, 5));
		Banco.Connetti();
		// The periods are loaded after Connetti because they come from the test database. 15.000 a
		// year over the 0,8 years of period 1/2025 gives 12.000, and a period not in the table,
		// such as 1999, throws.
		Quotazione4R.caricaPeriodi();
		Assert.Equal(12000, Quotazione4R.KmTeoriciTotaliSemplificato(15000, "1/2025"));
		Assert.Throws<Exception>(() => Quotazione4R.KmTeoriciTotaliSemplificato(15000, "1999"));
		// A car older than the km coefficients' last row takes that row: 80 kW petrol, column ≤90.
		Quotazione4R.caricaCoefficienti();
		Assert.Equal(5.3, new Quotazione4R().findCoefficiente(6, 80, 'B'));
	}

	[Fact]
	public void IncidenzaKmContaSoloIMigliaiaInteri()
	{
		Assert.Equal(-170, Quotazione4R.calcolaIncidenzaKm(17500, 12000, 8500), 6);
		// Being 3.000 km under the expected figure raises the quote by 51, which is 17 per
		// thousand. Being 900 under is less than a whole thousand and gives 0.
		Assert.Equal(51, Quotazione4R.calcolaIncidenzaKm(9000, 12000, 8500), 6);
		Assert.Equal(0, Quotazione4R.calcolaIncidenzaKm(11100, 12000, 8500), 6);
		// 0 real km gives no adjustment at all, rather than a credit for 12 thousands.
		Assert.Equal(0, Quotazione4R.calcolaIncidenzaKm(0, 12000, 8500), 6);
	}

	[Fact]
	public void TextUtilFormatta()
	{
		// testoADestra pads to 15 characters and drops the leading zeros, so the last eight
		// characters are three spaces and 12000.
		Assert.Equal("   12000", TextUtil.testoADestra("0012000").Substring(7));
		Assert.Equal(15, TextUtil.testoADestra("12000").Length);
		Assert.Equal("0", TextUtil.togliZeri("000"));
		Assert.Equal("0,50", TextUtil.objectADestra(0.5).Trim());
		Assert.Equal("1.234,00", TextUtil.euroFormat("1.234"));
		Assert.Equal("12.345,50", TextUtil.euroFormat("12345,5"));
		Assert.Equal("0,00", TextUtil.euroFormat(""));
		Assert.Equal("'D''ARCO'", TextUtil.SurroundedWithApex("D''ARCO"));
		Assert.Equal("''", TextUtil.SurroundedWithApex(""));
		Assert.Equal("PUNTO", TextUtil.ResizeModello("PUNTO   1.2"));
		Assert.Equal("200301000001", TextUtil.SwapCodiceInfocar("000001200301"));
	}

	[Fact]
	public void FindDatabaseCercaAccantoAlProgramma()
	{
		Banco.Prepara(true);
		new StorageInfo();
		// The database is found beside the program under data\, and a missing file gives an empty
		// path.
		Assert.Equal(StorageInfo.AppDirectory + "data\\", StorageInfo.FindDatabase("QuotazioniUsato", "data", "DBUSATO"));
		Assert.Equal("", StorageInfo.FindDatabase("QuotazioniUsato", "data", "MANCANTE"));
	}

	[Fact]
	public void SenzaDataDiEsportazioneLEdizioneNonEDisponibile()
	{
		Banco.Connetti();
		Assert.Equal("15/11/2026", Dbutil.ExportDateFormatD(QuotazioniUsatoApp.DBNAME));
		// With Settings emptied, the export date falls back to DateTime.MinValue and the month
		// text to Non disponibile.
		Dbutil.GetConnection(QuotazioniUsatoApp.DBNAME).ExecuteNonQuery("DELETE FROM Settings");
		Assert.Equal(DateTime.MinValue, Dbutil.ExportDateFormatG(QuotazioniUsatoApp.DBNAME));
		Assert.Equal("Non disponibile", Dbutil.Month(QuotazioniUsatoApp.DBNAME));
	}
}
