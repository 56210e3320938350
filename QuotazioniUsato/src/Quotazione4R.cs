/*
 * Works out used-vehicle valuation figures from two lookup tables held in static fields.
 * caricaCoefficienti fills a 5x5 grid of kilometre coefficients, and caricaPeriodi fills the
 * ordered list of period descriptions. Both read from the connection registered under DBNAME and
 * must run before the lookups that depend on them. findCoefficiente picks a grid cell by fuel, kW
 * band and age. The two KmTeorici methods estimate expected mileage from annual kilometres, and
 * calcolaIncidenzaKm turns the gap between expected and actual mileage into a price adjustment.
 */
using System;
using System.Collections;
using it.priradex.pda.utils;
using System.Windows.Forms;
using InTheHand.AdoceNet;

namespace it.priradex.pda.Tordavik.QuotazioniUsato
{
	public class Quotazione4R
	{
		/// <summary>
		/// Default registration month: 7 when only a year is given, 4 for a first-half string and
		/// 10 for a second-half string, as chosen by findmese.
		/// </summary>
		public static readonly int DEF_MESE_ANNO = 7;
		public static readonly int DEF_MESE_1SEM = 4;
		public static readonly int DEF_MESE_2SEM = 10;

		public static readonly char CAT_AUTOVETTURE	= 'A';
		public static readonly char CAT_FUORISTRADA = 'F';
		public static readonly char CAT_VEICOLICOMMERCIALI = 'V';

		private static ArrayList periodi = new ArrayList(12);
		private static double[,] coefficienti = new double[5,5];
		private static readonly int[] BenzinaKw = { 56,75,90,111,999 };
		private static readonly int[] DieselKw	= { 50,66,73,85,999 };
		/// <summary>
		/// Indexed by a description's position in periodi, so both must list the periods in the
		/// same order. For example, index 3 gives a multiplier of 1.
		/// </summary>
		private static readonly double[] PeriodoCoeffKm = {0,0.45,0.8,1,1.95,2.85,3.65,4.35,5,5.6,6.2,6.8};
		public static void caricaCoefficienti()
		{
			Recordset rs = new Recordset();
			rs.Open(QuotazioniUsatoApp.QRY_COEFFICIENTI, Dbutil.GetConnection(QuotazioniUsatoApp.DBNAME), LockType.adLockOptimistic);
			for (; !rs.EOF; rs.MoveNext() )
				addRowCoeff(rs.AbsolutePosition-1, rs.Fields);
			rs.Close();
			rs.Dispose();
		}
		public static void caricaPeriodi()
		{
			Recordset rs = new Recordset();
			rs.Open(QuotazioniUsatoApp.QRY_PERIODI, Dbutil.GetConnection(QuotazioniUsatoApp.DBNAME), LockType.adLockOptimistic);
			for (; !rs.EOF; rs.MoveNext() )
				addPeriodo(rs.Fields);
			rs.Close();
			rs.Dispose();
		}
		private static void addRowCoeff(int Anni, FieldCollection fc)
		{
			for (int al=0; al<fc.Count; al++)
				coefficienti[Anni,al] = double.Parse(fc[al].ToString());
		}
		private static void addPeriodo(FieldCollection fc)
		{
			periodi.Add(fc[1].Value);
		}
		// dfi id periodo
		public static string getDescPeriodo(int key)
		{
			return periodi[key].ToString();
		}
		public double findCoefficiente(int _anni, int _kw, char _alimentazione)
		{
			// Each column is a kW band, upper bound inclusive. A petrol car ('B') of 80 kW gets
			// column 2 (≤90). Any other fuel code uses the diesel bounds. Each row is a year of age,
			// and a car older than the last row takes that row.
			int col = findColumn(_alimentazione, _kw);
			// Ages from 0 up to 2 all map to row 2, because the search starts at 2. Ages above the
			// last index take the last row.
			int row = findRow(_anni);
			return coefficienti[row,col];
		}
		private int findColumn(char alimentazione, int kw)
		{
			if (isBenzina(alimentazione))
			{
				for (int k=0; k<BenzinaKw.Length; k++)
				{
					if (kw <= BenzinaKw[k])
						return k;
				}
			}
			else
			{
				for (int k=0; k<DieselKw.Length; k++)
				{
					if (kw <= DieselKw[k])
						return k;
				}
			}
			return -1;

		}
		private int findRow(int anni)
		{
			for (int k=2; k<coefficienti.GetLength(0); k++)
			{
				if (anni<=k)
					return k;
			}
			return coefficienti.GetLength(0)-1;
		}
		private bool isBenzina(char ali)
		{
			return (ali=='B');
		}
		public static bool isVCommerciale(char catego)
		{
			if (catego == CAT_VEICOLICOMMERCIALI)
				return true;
			return false;
		}
		public static int KmTeoriciTotaliEsatto(int kmAnnui, int mesiAnzianita)
		{
			double ris = 0;
			// Example: 12000 km a year over 30 months gives kmMensili 1000. That is 12000 at 100%,
			// then 11400 at 95%, then 6 months at 90% = 5400, for 28800 in total.
			double kmMensili = kmAnnui / (double) 12;
			if (mesiAnzianita > 12)
			{
				ris = 12 * kmMensili * 1 / 100 * 100.0d;
				if (mesiAnzianita > 24)
				{
					ris += 12 * kmMensili * 1 / 100 * 95.0d;
					if (mesiAnzianita > 36)
					{
						ris += 12 * kmMensili * 1 / 100 * 90.0d;
						if (mesiAnzianita > 48)
						{
							ris += 12 * kmMensili * 1 / 100 * 80.0d;
							if (mesiAnzianita > 60)
							{
								ris += 12 * kmMensili * 1 / 100 * 70.0d;
								if (mesiAnzianita > 72)
								{
									ris += 12 * kmMensili * 1 / 100 * 65.0d;
									ris += (mesiAnzianita -72) * kmMensili * 1 / 100 * 60.0d;
								}
								else
									ris += (mesiAnzianita -60) * kmMensili * 1 / 100 * 65.0d;
							}
							else
								ris += (mesiAnzianita -48) * kmMensili * 1 / 100 * 70.0d;
						}
						else
							ris += (mesiAnzianita -36) * kmMensili * 1 / 100 * 80.0d;
					}
					else
						ris += (mesiAnzianita -24) * kmMensili * 1 / 100 * 90.0d;
				}
				else
					ris += (mesiAnzianita -12) * kmMensili * 1 / 100 * 95.0d;
			}
			else
				ris = mesiAnzianita * kmMensili * 1 / 100 * 100.0d;
			// Floors to whole kilometres before the cast.
			ris = Math.Floor(ris);
			return (int) ris;
		
		}
		public static int KmTeoriciTotaliSemplificato(int kmAnnui, string periodo)
		{
			// The text must match a loaded description exactly, and the first match wins.
			int index = periodi.IndexOf(periodo);
			if (index==-1)
				throw new Exception("Descrizione periodo non prevista");
			double ris = kmAnnui * PeriodoCoeffKm[index];
			return (int) ris;
		}
		public static int calcolaAnzianita(string periodoimm)
		{
			// Example: a year-only registration (month 7) from the previous year, read in month 3,
			// gives 0*12 + (12-7+3) = 8 months.
			return ( (DateTime.Now.Year - findanno(periodoimm) -1) *12 ) +
				( 12 - findmese(periodoimm) +  DateTime.Now.Month);
		}
		public static double calcolaIncidenzaKm(int kmreali, int kmteorici, double quotazione)
		{
			double ris = 0;
			int dKm = kmteorici - kmreali;
			// dKm/1000 is integer division. For example, expected 50000 against actual 62500 gives
			// -12. Then -12*0.4 = -4.8, so on a 10000 quotation the adjustment is -480.
			if (dKm<0)
				ris = quotazione * ( (dKm/1000) * 0.4) / 100;
			else
				if (dKm>0)
					ris = quotazione * ( (dKm/1000) * 0.2) / 100;
			// A zero or negative actual mileage cancels any adjustment.
			if (kmreali <=0)
				return 0;
			else
				return ris;
		}
		private static int findanno(string periodoimm)
		{
			// The year is always the last four characters, whatever prefix comes before them.
			periodoimm = periodoimm.Substring(periodoimm.Length -4,4);
			return int.Parse(periodoimm);
		}

		private static int findmese(string periodoimm)
		{
			// Strings of four characters or fewer hold only a year and fall back to the default
			// month.
			if (periodoimm.Length > 4)
			{
				if (periodoimm.StartsWith("1"))
					return DEF_MESE_1SEM;
				if (periodoimm.StartsWith("2"))
					return DEF_MESE_2SEM;
			}
			return DEF_MESE_ANNO;
		}
	}
}
