/*
 * Checks that UtraDateChecker.mustImport asks for an import only when UTRA.TXT is newer than the
 * export stamp stored in the database. MustImport stores a stamp with Banco.Importato and prepares
 * the file before asking.
 */
using System;
using System.IO;
using it.priradex.pda.utils;
using it.priradex.pda.Tordavik.StockUsato;
using Xunit;

public class UtraDateCheckerTest
{
	private static bool MustImport(string dataEsportazione)
	{
		Banco.Importato(dataEsportazione);
		Banco.Prepara(Banco.Utra, true);
		return UtraDateChecker.mustImport(Banco.Dati + "UTRA.TXT");
	}

	[Fact]
	public void SiImportaSoloUnFilePiuRecenteDelDatabase()
	{
		new StorageInfo();
		Banco.Prepara(null, false);
		Assert.False(UtraDateChecker.mustImport(Banco.Dati + "UTRA.TXT"));
		Banco.Prepara(Banco.Utra, false);
		Assert.True(UtraDateChecker.mustImport(Banco.Dati + "UTRA.TXT"));
		// A stamp that cannot be read, or one older than the file, leads to an import.
		Assert.True(MustImport("non una data"));
		Assert.True(MustImport("01/01/2000 00:00:00"));
		// Only the "no import" answer leaves the database connection open.
		Assert.Null(Dbutil.GetConnection(StockUsatoApp.DbName));
		Assert.False(MustImport("01/01/2099 00:00:00"));
		Assert.NotNull(Dbutil.GetConnection(StockUsatoApp.DbName));
		// The import keeps the file's time to the second; the same file, a fraction later, is not new.
		Banco.Avvia(Banco.Utra, false, null);
		// The file time has a fraction of a second, while the stored stamp keeps whole seconds.
		// The check must still say the file is not new.
		Assert.NotEqual(0, File.GetCreationTime(Banco.Dati + "UTRA.TXT").Ticks % TimeSpan.TicksPerSecond);
		Dbutil.getInstance().DisposeConnection(StockUsatoApp.DbName);
		Assert.False(UtraDateChecker.mustImport(Banco.Dati + "UTRA.TXT"));
	}
}
