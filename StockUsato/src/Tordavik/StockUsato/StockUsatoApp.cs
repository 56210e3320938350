/*
 * Starts the app: it looks for a UTRA.TXT in the data folder beside the executable, and if
 * UtraDateChecker says it is newer than the current database, UtraImporter rebuilds the database
 * from it before the main form opens. When the import fails, a connection to the existing database
 * file is opened if none is open, and the user is told that the previous version is in use. The
 * static SQL pieces and file, folder and database names are shared with the other classes: the
 * names are used to build paths and connection keys, and DataPath finds and caches the folder that
 * holds the database.
 */
using System.Windows.Forms;

namespace it.priradex.pda.Tordavik.StockUsato 
{	/// <summary>
	/// Class principale dell'applicazione, entrypoint per il Framework
	/// </summary>
	public class StockUsatoApp
	{
		/// <summary>
		/// The prefixes that end in "=" or "like" are completed by the caller with a quoted value,
		/// such as one made by TextUtil.SurroundedWithApex, followed by the matching OrderBy
		/// suffix.
		/// </summary>
		public static readonly string sqlmarca="SELECT marca FROM MARCHE ORDER BY marca"; 
		public static readonly string sqlmodello="SELECT modello FROM MODELLI WHERE marca=";
		public static readonly string sqlmodelloOrderBy="ORDER BY MODELLO";
		public static readonly string sqlallestimento="SELECT fkAAMMINFOCAR,USA_DESALL FROM STOCK WHERE USA_DESMOD like ";
		public static readonly string sqlallestimentoOrderBy=" ORDER BY USA_DESALL";
		public static readonly string sqlusato="SELECT fkAAMMINFOCAR, USA_DESALL, sTARGA, sMMA FROM STOCK ";
		public static readonly string sqlusatoOrderBy=" ORDER BY USA_DESALL";
		public static readonly string sqldetail="SELECT fkAAMMINFOCAR, sPERIMM, sTARGA, fkCOLORE, lKMPERCI, sGARANZIA, \r\n"
										+ "\t\t\t\t\t\t\t\t\t\tsFATTURABILE, dDATRIT, NOTE_NOTE, USA_DESMAR, USA_DESMOD, USA_DESALL, sFUNZIORIT, \r\n"
										+ "\t\t\t\t\t\t\t\t\t\tdDATSCADBOLLO, QUO_USAEURO, dbPRERITE, dbPREVENE, dbRIPMECCE, dbRIPCARRE, \r\n"
										+ "\t\t\t\t\t\t\t\t\t\tdbRIPPNEUE, dbRIPINTE, EQUIP FROM STOCK WHERE sTARGA=";
        
        public static readonly string DbFileName = "Stockppc.cdb";
        public static readonly string DbName = "STOCK";
        public static readonly string AppFolder = "StockUsato";
		public static readonly string DataFolder = "data";
		/// <summary>
		/// Entrypoint per l'app win32
		/// </summary>
		static void Main()
		{
			//Se esiste il file Utra*.txt allora si puo' tentare l'importazione
			storage = new utils.StorageInfo();
            utils.Dbutil.getInstance();
            string UtraFileName = utils.StorageInfo.AppDirectory + DataFolder +"\\UTRA.TXT";
            // StorageInfo must already be constructed here, because mustImport reads DataPath, and
            // FindDatabase loops over the static list of storage names that the constructor fills.
            if (UtraDateChecker.mustImport(UtraFileName))
			{
				System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;

				// ConfigFileDate is set by the mustImport call just above, so the importer stores
				// the creation time of this UTRA file as the new export date.
				UtraImporter importer = new UtraImporter(UtraDateChecker.ConfigFileDate, 
															UtraFileName,  
															utils.StorageInfo.AppDirectory + DataFolder+"\\"+DbFileName);
				
				//prova ad importare i dati
				//se fallisce
				if(!importer.Run())
				{
					//Apri una connessione di apoggio nel caso in cui l'importazione non riesca ed apre la precedente versione-
					if(utils.Dbutil.GetConnection(DbName)==null)
						utils.Dbutil.getInstance().AddConnection(DbName,utils.StorageInfo.AppDirectory + DataFolder+"\\"+DbFileName);
					// The wait cursor is cleared before the message box so the user is not left
					// with a busy cursor while the dialog is open.
					System.Windows.Forms.Cursor.Current = Cursors.Default;
					MessageBox.Show("Importazione fallita !\nAvvio di StockUsato con la versione precedente");
				}

				//Important!! Avoid mistake path!!
				datapath=utils.StorageInfo.FindDatabase(AppFolder, DataFolder, DbFileName); 
				System.Windows.Forms.Cursor.Current = Cursors.Default;
			}

			//Avvia il Framework
			Application.Run(new MainForm());			
		}

		/// <summary>
		/// Cached result of FindDatabase. An empty string, meaning no database was found, is cached
		/// as well, because a search runs only while the value is null. This is why Main searches
		/// again after an import has created the file.
		/// </summary>
		private static string datapath;
		public static string DataPath
		{
			get
			{
				if(datapath==null)
					datapath=utils.StorageInfo.FindDatabase(AppFolder, DataFolder, DbFileName);
				return datapath;
			}
		}
		private static utils.StorageInfo storage;
	}

}
