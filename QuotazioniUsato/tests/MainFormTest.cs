/*
 * Opens the quotation program's start screen over a database built from the test rows, or with no
 * database at all. It checks the data edition label, the message given when the database is
 * missing, the methodology text and the exit button.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using it.priradex.pda.Tordavik.QuotazioniUsato;
using Xunit;

public class MainFormTest
{
	[Fact]
	public void AllAvvioMostraLEdizioneDeiDati()
	{
		Banco.Prepara(true);
		using (MainForm form = new MainForm())
			Assert.Equal("Edizione dati: novembre 2026", Finestre.Campo<Label>(form, "lblVersion").Text);
	}

	[Fact]
	public void SenzaDatabaseQuotazioniLoDice()
	{
		// Without the database file, the label reports it. Pressing Quotazioni then produces
		// exactly one message, checked after the form is disposed.
		Banco.Prepara(false);
		List<string> messaggi = new List<string>();
		using (Quando.MessageBox(DialogResult.OK, messaggi))
		using (MainForm form = new MainForm())
		{
			Assert.Equal("Versione: database non presente", Finestre.Campo<Label>(form, "lblVersion").Text);
			Finestre.Campo<Button>(form, "btnQuotazioni").PerformClick();
		}
		Assert.Equal(new[] { "Impossibile trovare il database" }, messaggi);
	}

	[Fact]
	public void MetodologiaMostraIlTesto()
	{
		Banco.Prepara(true);
		List<string> messaggi = new List<string>();
		using (Quando.MessageBox(DialogResult.OK, messaggi))
		using (MainForm form = new MainForm())
			Finestre.Campo<Button>(form, "btnMetodologia").PerformClick();
		Assert.Equal(new[] { QuotazioniUsatoApp.METODOLOGIA }, messaggi);
	}

	[Fact]
	public void EsciChiudeIlProgramma()
	{
		Banco.Prepara(true);
		// No using block here, because the click itself must dispose the form, which IsDisposed
		// then confirms.
		MainForm form = new MainForm();
		Finestre.Campo<Button>(form, "btnExit").PerformClick();
		Assert.True(form.IsDisposed);
	}
}
