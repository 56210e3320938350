/*
 * Saves a FIAT PUNTO quotation through DettaglioForm into the Quotazioni folder beside the
 * program. It checks the file's contents, the seller stored in settings.ini, the confirmation
 * asked before overwriting, and Annulla. Salva fills the file name box with the given name and
 * button, and answers every message box with the given result, collecting their texts.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using it.priradex.pda.data;
using it.priradex.pda.Tordavik.QuotazioniUsato;
using Xunit;

public class SalvataggioTest
{
	private static Valutazione Punto()
	{
		Valutazione v = new Valutazione();
		v.Marca = "FIAT"; v.Modello = "PUNTO"; v.Allestimento = "PUNTO 1.2 Active";
		v.CodiceInfocar = "200301000001"; v.PrimaImm = "1/2025"; v.Categoria = 'A';
		// A quote of 8.500, a variation of -170 and 500 in counted costs make the total of 7.830
		// that the saved file must show.
		v.Quotazione = 8500; v.KmReali = 17500; v.IncidenzaKm = -170; v.SpeseGest = 500; v.SpeseChecked = true;
		return v;
	}

	/// <summary>OK on DettaglioForm, the file name typed in the box and OK or Annulla pressed there.</summary>
	private static List<string> Salva(string venditore, string note, string nomeFile, string bottone, DialogResult risposta)
	{
		List<string> messaggi = new List<string>();
		using (Quando.MessageBox(risposta, messaggi))
		using (new Quando("InputBox", box =>
		{
			// The name box is answered by typing into its only text box and pressing the button
			// whose caption matches.
			box.Controls.OfType<TextBox>().Single().Text = nomeFile;
			box.Controls.OfType<Button>().Single(b => b.Text == bottone).PerformClick();
		}))
		using (DettaglioForm form = new DettaglioForm(Punto()))
		{
			form.Show();
			Finestre.Campo<TextBox>(form, "txtVenditore").Text = venditore;
			// A null note leaves the notes box untouched, so the saved file has no NOTE line.
			if (note != null)
				Finestre.Scrivi(Finestre.Campo<TextBox>(form, "tbNote"), note);
			Finestre.Campo<Button>(form, "btnOk").PerformClick();
		}
		return messaggi;
	}

	[Fact]
	public void SalvaLaQuotazioneInQuotazioni()
	{
		Banco.Prepara(true);
		string file = Banco.Cartella + "Quotazioni/FIAT_200301000001.txt";
		File.Delete(file);
		Assert.Equal(new[] { "Salvataggio eseguito correttamente" }, Salva("Mario Rossi", "Cliente interessato", "FIAT_200301000001.txt", "OK", DialogResult.OK));
		Assert.Contains("Venditore=Mario Rossi", File.ReadAllLines(Banco.Cartella + "settings/settings.ini"));
		string testo = File.ReadAllText(file);
		Assert.StartsWith(QuotazioniUsatoApp.PRINT_HEADER, testo);
		Assert.Contains("Mario Rossi", testo);
		Assert.Contains(Punto().PrintInfo, testo);
		Assert.Contains("Quotazione personalizzata: 7.830", testo);
		Assert.Contains("NOTE: Cliente interessato", testo);
		// Line endings are normalised to CRLF before comparing, so the check holds whichever
		// separator the footer is written with.
		Assert.EndsWith(QuotazioniUsatoApp.PRINT_FOOTER + "\r\n", testo.Replace("\n", "\r\n").Replace("\r\r\n", "\r\n"));
	}

	[Fact]
	public void UnFileEsistenteSiSovrascriveSoloSeConfermato()
	{
		Banco.Prepara(true);
		Directory.CreateDirectory(Banco.Cartella + "Quotazioni");
		string file = Banco.Cartella + "Quotazioni/esistente.txt";
		File.WriteAllText(file, "precedente");
		// Answering No to the overwrite question leaves the old contents in place, while Yes
		// replaces them with the new quotation.
		Assert.Equal(new[] { "Il file esiste già.Sovrascrivere ?" }, Salva("Mario Rossi", null, "esistente.txt", "OK", DialogResult.No));
		Assert.Equal("precedente", File.ReadAllText(file));
		Salva("Mario Rossi", null, "esistente.txt", "OK", DialogResult.Yes);
		Assert.DoesNotContain("NOTE:", File.ReadAllText(file));
		Assert.Contains(Punto().PrintInfo, File.ReadAllText(file));
	}

	[Fact]
	public void AnnullaNonSalvaNiente()
	{
		Banco.Prepara(true);
		string file = Banco.Cartella + "Quotazioni/annullato.txt";
		File.Delete(file);
		// Annulla in the name box writes nothing and raises no message.
		Assert.Empty(Salva("Mario Rossi", null, "annullato.txt", "Annulla", DialogResult.OK));
		Assert.False(File.Exists(file));
	}
}
