/*
 * Rebuilds the database file from a pipe-delimited UTRA text file. Run closes any open connection,
 * renames the current file to ".old", copies an empty template over the destination, creates the
 * STOCK, MARCHE and MODELLI tables, then reads the text one record at a time. For each record it
 * keeps 24 of the 55 fields and inserts the row only if it passes a date filter. Brands and models
 * are written once each, tracked in two lists. After all rows it records the export date in
 * SETTINGS. Any exception restores the ".old" copy.
 */
using System;
using System.Collections;
using System.IO;

using InTheHand.AdoceNet;

namespace it.priradex.pda.Tordavik.StockUsato
{
	public class UtraImporter
	{
		private readonly string utrafilename;
		private readonly string DestFileName;
		private readonly string updateDate;
		private Connection conn;
		private ArrayList marche;
		private ArrayList modelli;

		public UtraImporter(string utraDate, string filename, string destFilename)
		{
			updateDate = utraDate;
			utrafilename = filename;
			DestFileName = destFilename;
		}

		/// <summary>
		/// Steps must run in this order: the connection is disposed first so the file can be moved,
		/// and the backup is removed only after the import has finished. Returns false instead of
		/// throwing, so the caller can fall back to the old file.
		/// </summary>
		public bool Run()
		{
			try
			{
				//chiude la connessione se c'e'
				if (utils.Dbutil.GetConnection(StockUsatoApp.DbName) != null)
					utils.Dbutil.getInstance().DisposeConnection(StockUsatoApp.DbName);
				createBackup();
				createDatabase();
				import();
				removeBackup();
				return true;
			}
			catch (Exception)
			{
				// The connection to the half-built file is disposed before the backup is moved
				// back over it.
				rollbackImport();
				return false;
			}
		}

		private void DeleteIfExists(string file)
		{
			if(File.Exists(file))
				File.Delete(file);
		}

		private void createBackup()
		{
			if(File.Exists(DestFileName))
			{
				// A leftover ".old" is deleted first because File.Move throws when the target
				// already exists.
				DeleteIfExists(DestFileName+".old");
				File.Move(DestFileName, DestFileName+".old");
			}
		}

		private void removeBackup()
		{
			DeleteIfExists(DestFileName+".old");
		}

		private void rollbackImport()
		{
			utils.Dbutil.getInstance().DisposeConnection(StockUsatoApp.DbName);
			if(File.Exists(DestFileName+".old"))
			{
				DeleteIfExists(DestFileName);
				File.Move(DestFileName+".old", DestFileName);
			}
		}

		private void createDatabase()
		{
			// createEmptyDb must come first: it sets conn, which the three table builders use.
			createEmptyDb();
			createDbTable();
			createMarcheTable();
			createModelliTable();
		}

		private void createEmptyDb()
		{
			//copia il db vuoto
            File.Copy(utils.StorageInfo.AppDirectory+StockUsatoApp.DataFolder+"\\vuoto.cdb", DestFileName, true);

			//prova a leggere il db nuovo creato
			utils.Dbutil.getInstance().AddConnection(StockUsatoApp.DbName, DestFileName);
			// The same connection stays in Dbutil under DbName after a successful run, so the app
			// keeps using the new file without reopening it.
			conn = utils.Dbutil.GetConnection(StockUsatoApp.DbName);
		}

		private void createDbTable()
		{
			string sqlcreatedb="CREATE TABLE STOCK ( fkAAMMINFOCAR varchar(12), sMMA varchar(40), sPERIMM varchar(12), sTARGA varchar(10), " 
								+" fkCOLORE varchar(50), lKMPERCI varchar(7), sGARANZIA varchar(2), sFATTURABILE varchar(2), "
								+" dDATRIT varchar(10), dDATVEN varchar(10), NOTE_NOTE varchar(50), EQUIP text, "
								+" USA_DESMAR varchar(20), USA_DESMOD varchar(40), USA_DESALL varchar(40), "
								+" sFUNZIORIT varchar(20), dDATSCADBOLLO varchar(10), QUO_USAEURO varchar(10), "
								+" dbPRERITE varchar(10), dbPREVENE varchar(10), dbRIPMECCE varchar(10), "
								+" dbRIPCARRE varchar(10), dbRIPPNEUE varchar(10), dbRIPINTE varchar(10))";		

			conn.ExecuteNonQuery(sqlcreatedb);
		}

		private void createMarcheTable()
		{
			conn.ExecuteNonQuery("CREATE TABLE MARCHE (marca varchar(20))");
		}

		private void createModelliTable()
		{
			conn.ExecuteNonQuery("CREATE TABLE MODELLI (marca varchar(20), modello varchar(40))");
		}

		//set data aggiornamento del db
		private void setDataAggiornamento()
		{
			conn.ExecuteNonQuery("CREATE TABLE SETTINGS (campo VARCHAR(50), valore VARCHAR(50))");
			// Single quotes in the date are doubled so the value stays inside its SQL string
			// literal.
			conn.ExecuteNonQuery("INSERT INTO SETTINGS VALUES('dataEsportazione', '"+updateDate.Replace("'", "''")+"')");
		}

		private bool import()
		{
			marche = new ArrayList();
			modelli = new ArrayList();
			using (StreamReader sr = new StreamReader(utrafilename))
			{
				// A record can span several physical lines. They are joined with no separator
				// until the text has exactly 55 pipes or the file ends. Empty lines are skipped.
				while(sr.Peek() > 0)
				{
					string tmp = sr.ReadLine();
					while(!tmp.Equals("") && checkPipesCount(tmp))
					{
						string next = sr.ReadLine();
						if (next == null)
							break;
						tmp+= next;
					}
				
					if (!tmp.Equals(""))
						importRow(tmp);
				}
			}

			setDataAggiornamento();
			return true;
		}

		private bool checkPipesCount(string line)
		{
			int count = 0;
			for (int i=0; i<line.Length; i++)
			{
				if (line[i] == '|')
					count++;
			}
			// Returns true while the record is still incomplete, that is while its pipe count
			// differs from 55, the number of entries in FieldType.
			return count != 55;
		}

		/// <summary>
		/// aggiunge la marca e ritorna il nome della marca nel formato 'Marca'
		/// </summary>
		private string addMarca(string nome)
		{
			// The value arrives already quoted by NextValue, so this leaves it unchanged. The
			// quoted form is both the duplicate-check key and the SQL literal.
			nome = utils.TextUtil.SurroundedWithApex(nome);
			
			if (!marche.Contains(nome))
			{
				marche.Add(nome);
				conn.ExecuteNonQuery("INSERT INTO MARCHE VALUES (" + nome + ")");
			}
			//ritorna 'MARCA'
			return nome;
		}

		private void addModello(string nome, string marca)
		{
			// For example, 'Punto   5p' is cut at the triple space to 'Punto, and
			// SurroundedWithApex then adds back the closing quote, giving 'Punto'. Duplicates are
			// checked on the model name alone, not per brand.
			nome = utils.TextUtil.SurroundedWithApex(utils.TextUtil.ResizeModello(nome));
			if (!modelli.Contains(nome))
			{
				modelli.Add(nome);
				conn.ExecuteNonQuery("INSERT INTO MODELLI VALUES ("+marca+", "+ nome + ")");
			}
		}

		private void importRow(string row)
		{
			// One code per pipe-terminated field: 's' skips the field and 'G' keeps it. The 24 'G'
			// entries match the 24 STOCK columns by position.
			char[] FieldType ={	's','s','G','G','G','G','s','G','G','G',
							's','G','s','s','s','s','G','G','s','s',
							's','s','s','G','G','s','s','s','s','G',
							'G','G','G','G','s','s','s','s','s','s',
							's','s','s','s','s','s','G','G','s','G',
							's','G','G','G','G'};
			//importa tutte le colonne come stringa formattata
            ArrayList values = new ArrayList();
			foreach (char t in FieldType)
			{
				if (t.Equals('s'))
					SkipValues(ref row, 1);
				else
					values.Add(utils.TextUtil.SurroundedWithApex(NextValue(ref row)));
			}
			// By position, values[8] and values[9] fill dDATRIT and dDATVEN. A row is stored only
			// when the first is set and the second is empty (''). values[12] and values[13] are
			// the brand and model.
			if (!values[8].ToString().Equals("''") && values[9].ToString().Equals("''"))
			{
				addModello(values[13].ToString(), addMarca(values[12].ToString())); 
				insertIntoDb(values);
			}
		}

		/// <summary>
		/// skippa 'skippedValues' colonne
		/// </summary>
		private void SkipValues(ref string row, int skippedValues)
		{
			while (row.Length >= 1 && skippedValues >= 1)
			{
				// Assumes every field ends with a pipe; a field with no trailing pipe makes
				// IndexOf return -1 and Substring throw, which aborts the whole import.
				string s = row.Substring(0, row.IndexOf("|"));
				row = row.Remove(0, s.Length+1);
				skippedValues--;
			}
		}

		private string NextValue(ref string row)
		{
			string s = row.Substring(0, row.IndexOf("|"));
			row = row.Remove(0, s.Length+1);
			if (s.StartsWith("\""))
				s = s.Substring(1);
			if (s.EndsWith("\""))
				s = s.Substring(0, s.Length-1);
			// Strips one surrounding double quote on each side and doubles embedded single quotes.
			// For example "O'Neil" becomes 'O''Neil'.
			return "'" + s.Replace("'", "''") + "'";
		}

		/// <summary>
		/// valori sono formattati
		/// </summary>
		private void insertIntoDb(ArrayList values)
		{
			string sqlinsert="INSERT INTO STOCK VALUES (";
			foreach (string s in values)
			{
				sqlinsert += s + ", ";
			}
			// Removes the trailing ", " left by the loop before closing the VALUES list.
			sqlinsert = sqlinsert.Substring(0, sqlinsert.Length-2) + ")";
			conn.ExecuteNonQuery(sqlinsert);
		}
	}
}
