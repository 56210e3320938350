/*
 * Checks that importing an UTRA.TXT export fills the StockUsato database and that the app then
 * starts with it. Each test sets up the file and database through Banco, starts the app, and reads
 * private form fields in a callback through Finestre. It then queries the tables with Banco.Righe.
 * The cases are a fresh import, a database stamped newer than the file, a malformed file, and
 * neither file nor database.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using it.priradex.pda.Tordavik.StockUsato;
using Xunit;

public class ImportazioneTest
{
	[Fact]
	public void UtraTxtCostruisceIlDatabaseConLeAutoRitirateENonVendute()
	{
		string data = null;
		// The callback runs on the shown form and keeps the text of its private lblData label for
		// the last assert.
		Banco.Avvia(Banco.Utra, false, form => data = Finestre.Campo<Label>(form, "lblData").Text);
		// The record split over two lines is joined; the car sold and the one not taken in are left out.
		Assert.Equal(new object[] { "AB123CD", "EF456GH", "LM321NO", "GH111IJ" }, Banco.Righe("SELECT sTARGA FROM STOCK"));
		Assert.Equal(new object[] { "Tagliando fatto" }, Banco.Righe("SELECT NOTE_NOTE FROM STOCK WHERE sTARGA='AB123CD'"));
		Assert.Equal(new object[] { "Cliente d'oro" }, Banco.Righe("SELECT NOTE_NOTE FROM STOCK WHERE sTARGA='LM321NO'"));
		Assert.Equal(new object[] { "FIAT", "L'AUTOMOBILE", "ALFA ROMEO" }, Banco.Righe("SELECT marca FROM MARCHE"));
		Assert.Equal(new object[] { "PUNTO", "SPIDER", "GIULIA" }, Banco.Righe("SELECT modello FROM MODELLI"));
		string esportazione = (string)Banco.Righe("SELECT valore FROM SETTINGS WHERE campo='dataEsportazione'")[0];
		// The stored dataEsportazione is the file's creation time in "G" format, and the label
		// shows only the part before its first space.
		Assert.Equal(File.GetCreationTime(Banco.Dati + "UTRA.TXT").ToString("G"), esportazione);
		Assert.Equal("Dati al: " + esportazione.Substring(0, esportazione.IndexOf(' ')), data);
	}

	[Fact]
	public void UnDatabaseNonPiuVecchioDelFileRestaComE()
	{
		// A 2099 stamp makes the file look older, so no import runs and the deleted row stays
		// gone: 3 rows, not 4.
		Banco.Importato("01/01/2099 00:00:00");
		Banco.Esegui("DELETE FROM STOCK WHERE sTARGA='GH111IJ'");
		Banco.Avvia(Banco.Utra, true, null);
		Assert.Equal(3, Banco.Righe("SELECT sTARGA FROM STOCK").Length);
	}

	[Fact]
	public void UnFileMalformatoLasciaIlDatabasePrecedente()
	{
		Banco.Importato("01/01/2000 00:00:00");
		List<string> messaggi = new List<string>();
		string[] marche = null;
		// The text is a single record that fails to import, and messaggi collects the message box
		// texts.
		Banco.Avvia("x0|x1|000001200301|ROTTO|\r\n", true, form => marche = Voci(Finestre.Campo<ComboBox>(form, "cmbMarca")), messaggi);
		Assert.Equal(new[] { "Importazione fallita !\nAvvio di StockUsato con la versione precedente" }, messaggi);
		// The combo lists the brands sorted, unlike the MARCHE row order.
		Assert.Equal(new[] { "ALFA ROMEO", "FIAT", "L'AUTOMOBILE" }, marche);
		Assert.Equal(4, Banco.Righe("SELECT sTARGA FROM STOCK").Length);
		Assert.False(File.Exists(Banco.Database + ".old"));
	}

	[Fact]
	public void SenzaUtraTxtNeDatabaseLoDice()
	{
		string data = null;
		Banco.Avvia(null, false, form => data = Finestre.Campo<Label>(form, "lblData").Text);
		Assert.Equal("Database non presente", data);
	}

	public static string[] Voci(ListControl elenco)
	{
		// ListControl has no Items, so the code casts to the concrete type; anything that is not a
		// ComboBox is taken as a ListBox.
		IEnumerable<object> voci = elenco is ComboBox ? ((ComboBox)elenco).Items.Cast<object>() : ((ListBox)elenco).Items.Cast<object>();
		return voci.Select(v => v.ToString()).ToArray();
	}
}
