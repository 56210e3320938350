using it.priradex.pda.Tordavik.QuotazioniUsato;

namespace it.priradex.pda.data
{
	/// <summary>
	/// I dati di una quotazione: l'auto scelta in FindForm, la quotazione, la variazione
	/// chilometrica e le spese di gestione mostrate da QuotazioneForm e salvate da DettaglioForm.
	/// </summary>
	public class Valutazione
	{
		public string Marca = "";
		public string Modello = "";
		public string Allestimento = "";
		public string CodiceInfocar = "";
		public string FineProduzione = "";
		public string PrimaImm = "";
		public char Categoria;
		public int KmTeorici;
		public int KmReali;
		public double Quotazione;
		public double IncidenzaKm;
		public double SpeseGest;
		public bool SpeseChecked;

		/// <summary>
		/// I veicoli commerciali non hanno variazione chilometrica.
		/// </summary>
		private double VariazioneKm
		{
			get { return Quotazione4R.isVCommerciale(Categoria) ? 0 : IncidenzaKm; }
		}

		/// <summary>
		/// Quotazione + variazione chilometrica - spese di gestione, se conteggiate
		/// </summary>
		public double calcolaTotale()
		{
			return Quotazione + VariazioneKm - (SpeseChecked ? SpeseGest : 0);
		}

		public string DescSpese
		{
			get { return "spese gestione"; }
		}

		public string PrintInfo
		{
			get
			{
				string info = Marca + " " + Modello + " " + Allestimento + "\r\n"
					+ "Codice Infocar: " + CodiceInfocar + "\r\n"
					+ "Immatricolazione: " + PrimaImm + "\r\n";
				if (!Quotazione4R.isVCommerciale(Categoria))
					info += "Km percorsi: " + KmReali.ToString("#,##0") + "\r\n";
				info += "Quotazione: " + Quotazione.ToString("#,##0") + "\r\n";
				if (!Quotazione4R.isVCommerciale(Categoria))
					info += "Variazione chilometrica: " + IncidenzaKm.ToString("#,##0") + "\r\n";
				if (SpeseChecked)
					info += "Importo " + DescSpese + ": " + SpeseGest.ToString("#,##0") + "\r\n";
				return info + "Quotazione personalizzata: " + calcolaTotale().ToString("#,##0");
			}
		}
	}
}
