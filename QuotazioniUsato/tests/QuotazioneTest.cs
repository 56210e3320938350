/*
 * Drives FindForm over the test database, from category through make, model, trim and registration
 * period to the km box, and then presses Avanti. Each choice fills the next list from the
 * database. Avanti's handler records QuotazioneForm's four amounts, flips the costs box, records
 * the total again with the car label, and closes the quote window.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using it.priradex.pda.Tordavik.QuotazioniUsato;
using Xunit;

public class QuotazioneTest
{
	private static string[] Voci(FindForm form, string combo)
	{
		// Items are turned into text in list order, so each assertion also checks ordering.
		return Finestre.Campo<ComboBox>(form, combo).Items.Cast<object>().Select(v => v.ToString()).ToArray();
	}

	private static void Scegli(FindForm form, string combo, string voce)
	{
		ComboBox elenco = Finestre.Campo<ComboBox>(form, combo);
		// FindStringExact gives -1 for an entry that is not there, which leaves the list with
		// nothing chosen.
		elenco.SelectedIndex = elenco.FindStringExact(voce);
	}

	/// <summary>Avanti, and what QuotazioneForm shows: quote, km variation, costs, total with and without costs.</summary>
	private static string[] Avanti(FindForm form)
	{
		List<string> valori = new List<string>();
		using (new Quando("QuotazioneForm", q =>
		{
			foreach (string campo in new[] { "tbQuotazione", "tbVarKm", "tbSpese", "tbTotale" })
				valori.Add(Finestre.Campo<TextBox>(q, campo).Text.Trim());
			// Clicking cbSpese flips whether the costs count, so the fifth value is the total
			// under the opposite setting. In the first test that is 8.500 - 170 - 500 = 7.830 with
			// costs, then 8.330 without.
			Finestre.Evento(Finestre.Campo<CheckBox>(q, "cbSpese"), "OnClick");
			valori.Add(Finestre.Campo<TextBox>(q, "tbTotale").Text.Trim());
			valori.Add(Finestre.Campo<Label>(q, "lblAuto").Text);
			q.Close();
		}))
			Finestre.Campo<Button>(form, "btnCalcola").PerformClick();
		return valori.ToArray();
	}

	[Fact]
	public void RicercaEQuotazioneDiUnAutovettura()
	{
		Banco.Connetti();
		using (FindForm form = new FindForm())
		{
			form.Show();
			Assert.Equal(new[] { "FIAT", "IVECO" }, Voci(form, "cmbMarca"));
			Scegli(form, "cmbMarca", "FIAT");
			Assert.Equal(new[] { "PUNTO", "DOBLO'" }, Voci(form, "cmbModello"));
			Scegli(form, "cmbModello", "PUNTO");
			Assert.Equal(new[] { "PUNTO 1.2 Active (01/03> )", "PUNTO 1.9 JTD (05/03>12/05)" }, Voci(form, "cmbAll"));
			Scegli(form, "cmbAll", "PUNTO 1.2 Active (01/03> )");
			// Periods quoted at 0 are not offered.
			Assert.Equal(new[] { "2/2025", "1/2025", "2023", "2022", "2021", "2020" }, Voci(form, "cmbAnnoImm"));
			Scegli(form, "cmbAnnoImm", "1/2025");
			// 15.000 km a year, 0,8 years of use for the period.
			Assert.Equal("12000", Finestre.Campo<TextBox>(form, "txtKm").Text.Trim());
			Finestre.Scrivi(Finestre.Campo<TextBox>(form, "txtKm"), "17500");
			// 5.500 km over: 5 thousands at 0,4 % of 8.500; costs 500.
			Assert.Equal(new[] { "8.500", "-0.170", "500", "7.830", "8.330", "[200301000001] FIAT PUNTO   1.2 5 PORTE PUNTO 1.2 Active (01/03> )" }, Avanti(form));
			// Another category leaves no old choice behind.
			Finestre.Campo<ComboBox>(form, "cmbCategoria").SelectedIndex = 2;
			Assert.Equal(new[] { "", "", "", "" }, new[] { "cmbMarca", "cmbModello", "cmbAll", "cmbAnnoImm" }.Select(c => Finestre.Campo<ComboBox>(form, c).Text));
		}
	}

	[Fact]
	public void IVeicoliCommercialiNonHannoVariazioneKm()
	{
		Banco.Connetti();
		using (FindForm form = new FindForm())
		{
			form.Show();
			Finestre.Campo<ComboBox>(form, "cmbCategoria").SelectedIndex = 2;
			Assert.Equal(new[] { "FIAT", "IVECO" }, Voci(form, "cmbMarca"));
			Scegli(form, "cmbMarca", "IVECO");
			Scegli(form, "cmbModello", "DAILY");
			Scegli(form, "cmbAll", "DAILY 35C12 (02/04> )");
			// For this category the km box is disabled once the trim is chosen.
			Assert.False(Finestre.Campo<TextBox>(form, "txtKm").Enabled);
			Scegli(form, "cmbAnnoImm", "2024");
			// A quote of 19.000 with an empty km variation and 800 in costs gives 18.200 with
			// costs and 19.000 without. The km variation counts as 0 for commercial vehicles.
			Assert.Equal(new[] { "19.000", "", "800", "18.200", "19.000" }, Avanti(form).Take(5));
		}
	}

	[Fact]
	public void KmErratiEDatiIncompletiDannoIlLoroMessaggio()
	{
		Banco.Connetti();
		List<string> messaggi = new List<string>();
		using (Quando.MessageBox(DialogResult.OK, messaggi))
		using (FindForm form = new FindForm())
		{
			form.Show();
			Scegli(form, "cmbMarca", "FIAT");
			// No used-car data for the JTD: the km box stays empty, and Avanti quotes it at 0 km.
			Scegli(form, "cmbModello", "PUNTO");
			Scegli(form, "cmbAll", "PUNTO 1.9 JTD (05/03>12/05)");
			Scegli(form, "cmbAnnoImm", "2020");
			// With the km box empty, the quote is 8.000 and the variation is 0.
			Assert.Equal(new[] { "8.000", "0" }, Avanti(form).Take(2));
			Finestre.Scrivi(Finestre.Campo<TextBox>(form, "txtKm"), "12a");
			// Calcola is pressed with non-numeric km text. The two messages collected must arrive
			// in the order asserted below.
			Finestre.Campo<Button>(form, "btnCalcola").PerformClick();
		}
		Assert.Equal(new[] { "Il valore inserito nel campo Km non è valido", "Dati per il calcolo incompleti o errati" }, messaggi);
	}
}
