/*
 * Holds the application's constants and lazily built settings. These are the database name and
 * folders, SQL prefixes that callers finish by appending a key, filter fragments, and printed
 * header, footer and method texts. DataPath searches for the database on first read and caches the
 * result. AbsoluteDatabaseName joins the cached path with DBNAME, so it only holds a real path
 * after DataPath has been read. Settings opens the ini file under the application directory on
 * first use and returns the same instance afterwards.
 */
using it.priradex.pda.utils;

namespace it.priradex.pda.Tordavik.QuotazioniUsato
{
	public class QuotazioniUsatoApp
	{
		public static readonly string DBNAME = "DBUSATO";
		public static readonly string APPFOLDERNAME = "QuotazioniUsato";
		public static readonly string DBFOLDERNAME = "data";
		public static readonly string DEFAULT_NOTE = "Inserire qui eventuali note";
		public static readonly string QRY_MARCHE =
			"SELECT pkCODMAR,sDESMAR FROM pkt_MARCHE";
		/// <summary>
		/// The query ends at the equals sign, so callers append the brand code. QRY_ALLESTIMENTI,
		/// QRY_DATI and QRY_QUOTAZ work the same way with their own keys.
		/// </summary>
		public static readonly string QRY_MODELLI =
			"SELECT pkCODMOD,sDESMOD FROM pkt_MODELLI WHERE fkCODMAR=";
		public static readonly string QRY_ALLESTIMENTI =
			"SELECT * FROM pkt_ALLESTIMENTI WHERE fkCODMOD =";
		public static readonly string QRY_DATI =
			"SELECT lKM_ANNUI,lSPESEGEST FROM pkt_DATI_USATO WHERE pkAAMMINFOCAR=";
		public static readonly string QRY_QUOTAZ =
			"SELECT dbEURO1,dbEURO2,dbEURO3,dbEURO4,dbEURO5,dbEURO6,dbEURO7,dbEURO8,dbEURO9,dbEURO10,dbEURO11 FROM pkt_LISTINO_USATO WHERE pkAAMMINFOCAR=";
		public static readonly string QRY_COEFFICIENTI =
			"SELECT dbEURO1,dbEURO2,dbEURO3,dbEURO4,dbEURO5 FROM pkt_PARAM_KM";
		/// <summary>
		/// Ordering by PROGRE fixes the list positions that Quotazione4R pairs with its per-period
		/// mileage multipliers.
		/// </summary>
		public static readonly string QRY_PERIODI =
			"SELECT PROGRE,USATX FROM pkt_PERIODO_USATO ORDER BY PROGRE";
		public static readonly string WHERE_AF = "isAf='1'";
		public static readonly string WHERE_VC = "isVc='1'";
		public static string PRINT_HEADER
		{
			get 
			{
				// Reading the header opens the settings file if needed, to insert the seller
				// value.
				return "=================================\r\nQuotazione usato Infocar PocketPc\r\n=================================\r\n" + Settings.getValue("Venditore") + "\r\n---------------------------------\r\n";
			}
		}
		public static string METODOLOGIA 
		{
			get
			{
				return "Le quotazioni di Quattroruote presenti in questo prodotto sono riferite a vetture con caratteristiche dettagliatamente descritte nella pagina introduttiva delle rispettive pubblicazioni \"Quattroruote Quotazioni Usato Autovetture e Fuoristrada\" e \"Veicoli Commerciali Leggeri\"";
			}
		}
		public static string PRINT_FOOTER
		{
			get 
			{
				return "\r\r\n\r\n\r\nI criteri di valutazione della vettura usata adottati in questo preventivo\r\nsi ispirano alla metodologia di Quattroruote e sono ricavati dalla banca dati\r\ndello stesso mensile. La quotazione di Quattroruote non tengono conto degli\r\nequipaggiamenti opzionali\r\n";
			}
		}
		private static string datapath = null;
		private static IniFile inifile;
		public static string DataPath
		{
			get
			{
				// Only null triggers the search, so an empty result is cached too and is not
				// searched for again.
				if (datapath==null)
					datapath = StorageInfo.FindDatabase(APPFOLDERNAME, DBFOLDERNAME,DBNAME);
				return datapath;
			}
		}
		public static string AbsoluteDatabaseName
		{
			get 
			{
				// Reads the cached field directly rather than DataPath, so it depends on DataPath
				// having been read first.
				return (datapath + DBNAME);
			}
		}
		public static IniFile Settings
		{
			get 
			{
				if (inifile==null)
					inifile = new IniFile(StorageInfo.AppDirectory + "settings\\settings.ini");
				return inifile;
			}
		}
	}
}
