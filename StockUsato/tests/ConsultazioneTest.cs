/*
 * Consults the stock through the program's own start screen, over a database imported from the
 * test UTRA.TXT. It covers the make, model and trim cascade, the plate list, the detail window
 * with its equipment window, and a make whose name contains an apostrophe.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using it.priradex.pda.Tordavik.StockUsato;
using Xunit;

public class ConsultazioneTest
{
	private static void Scegli(MainForm form, string combo, string voce)
	{
		ComboBox elenco = Finestre.Campo<ComboBox>(form, combo);
		elenco.SelectedIndex = elenco.FindStringExact(voce);
	}

	[Fact]
	public void MarcaModelloAllestimentoTargaDettaglioEquipaggiamento()
	{
		Banco.Importato("01/01/2099 00:00:00");
		List<string> visto = new List<string>();
		MainForm start = null;
		// Both handlers append to visto in the order the windows open. The equipment text comes
		// last because Accessori opens its window from inside the detail handler.
		using (new Quando("EquipForm", equip =>
		{
			visto.Add(Finestre.Campo<TextBox>(equip, "txtEquip").Text);
			Finestre.Campo<Button>(equip, "btnBack").PerformClick();
		}))
		using (new Quando("DetailForm", detail =>
		{
			visto.Add(Finestre.Campo<TabControl>(detail, "tabDettaglio").TabPages.Count.ToString());
			foreach (string campo in new[] { "txtCodInfocar", "txtMarca", "txtModello", "txtAllestimento", "txtTarga", "txtNote" })
				visto.Add(Finestre.Campo<TextBox>(detail, campo).Text);
			visto.Add(Finestre.Campo<TextBox>(detail, "txtPrVendita").Text);
			Finestre.Campo<Button>(detail, "btnAccessori").PerformClick();
			Finestre.Campo<Button>(detail, "btnBack").PerformClick();
		}))
			Banco.Avvia(null, true, form =>
			{
				start = form;
				// The assertion fixes both the order of the makes and that each one appears only
				// once.
				Assert.Equal(new[] { "ALFA ROMEO", "FIAT", "L'AUTOMOBILE" }, ImportazioneTest.Voci(Finestre.Campo<ComboBox>(form, "cmbMarca")));
				Scegli(form, "cmbMarca", "FIAT");
				Assert.Equal(new[] { "PUNTO" }, ImportazioneTest.Voci(Finestre.Campo<ComboBox>(form, "cmbModello")));
				Scegli(form, "cmbModello", "PUNTO");
				Assert.Equal(new[] { "PUNTO 1.2 Active", "PUNTO 1.9 JTD" }, ImportazioneTest.Voci(Finestre.Campo<ComboBox>(form, "cmbAllestimento")));
				Scegli(form, "cmbAllestimento", "PUNTO 1.2 Active");
				ListBox targhe = Finestre.Campo<ListBox>(form, "lstTarga");
				Assert.Equal(new[] { "AB123CD" }, ImportazioneTest.Voci(targhe));
				targhe.SelectedIndex = 0;
				Finestre.Campo<Button>(form, "btnDettaglio").PerformClick();
			});
		// The expected values are the tab count, the six text fields, the sale price as displayed,
		// and the equipment items one per line.
		Assert.Equal(new[] { "5", "200301000001", "FIAT", "PUNTO", "PUNTO 1.2 Active", "AB123CD", "Tagliando fatto", "    10.900,50", "Clima\r\nABS\r\nRadio" }, visto);
		// Esci closed the start screen and Main returned.
		Assert.True(start.IsDisposed);
	}

	[Fact]
	public void UnaMarcaConLApostrofoSiConsulta()
	{
		Banco.Importato("01/01/2099 00:00:00");
		string[] targhe = null;
		Banco.Avvia(null, true, form =>
		{
			// The apostrophe reaches each query doubled, so this make's model, trim and plate are
			// all found.
			Scegli(form, "cmbMarca", "L'AUTOMOBILE");
			Scegli(form, "cmbModello", "SPIDER");
			Scegli(form, "cmbAllestimento", "SPIDER 2.0 Turbo");
			targhe = ImportazioneTest.Voci(Finestre.Campo<ListBox>(form, "lstTarga"));
		});
		Assert.Equal(new[] { "LM321NO" }, targhe);
	}
}
