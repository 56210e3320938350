/*
 * Keeps one shared set of open AdoceNet database connections, keyed by a name the caller chooses,
 * and reads values from each database's Settings table. Callers must get the singleton through
 * getInstance before using any static member, because the constructor creates the shared table and
 * the static readers go through the stored instance. AddConnection opens and registers a database,
 * the export-date helpers read its "dataEsportazione" setting through DbSetting, and
 * DisposeConnection or Dispose closes connections.
 */
using InTheHand.AdoceNet;
using System.Collections;

namespace it.priradex.pda.utils
{
    public class Dbutil : System.IDisposable
	{
        /// <summary>
        /// Static map from name to open Connection; it stays null until the first getInstance call.
        /// </summary>
        private static Hashtable connections;
        private static Dbutil dbutil;

        private Dbutil()
        {
            connections = new Hashtable();
        }


        /// <summary>
        /// Lazy singleton with no locking; the first call builds the instance and the connection
        /// table.
        /// </summary>
        public static Dbutil getInstance()
        {
            if (dbutil == null)
            {
                dbutil = new Dbutil();
            }

            return dbutil;
        }

        /// <summary>
        /// Any failure, including a name already in the table, is rethrown as the same generic
        /// exception.
        /// </summary>
        public void AddConnection(string DbName, string AbsoluteDatabaseFileName)
        {
            try
            {
                Connection cnn = new Connection();
                cnn.Open(AbsoluteDatabaseFileName);
                connections.Add(DbName, cnn);
            }
            catch (System.Exception)
            {
                throw new System.Exception("Errore di connessione al database");
            }
        }

        /// <summary>
        /// Returns null for an unknown name.
        /// </summary>
        public static Connection GetConnection(string dbName)
        {
            
            return (Connection)connections[dbName];
        }


        /// <summary>
        /// Data di Esportazione del database in formato Stringa
        /// </summary>
        /// <returns>data</returns>
         public static string ExportDateFormatD(string Database)
         {
             string Data = dbutil.DbSetting(Database, "dataEsportazione");
             // Keeps only the text before the first space, so "a b" gives "a"; a value with no
             // space is returned whole.
             int spaceIndex = Data.IndexOf(" ");
             if (spaceIndex < 0)
             {
                 return Data;
             }
             return Data.Substring(0, spaceIndex); 
         }

   

         /// <summary>
         /// Data di Esportazione del database in formato data
         /// </summary>
         /// <returns>data</returns>
         public static System.DateTime ExportDateFormatG(string Database)
         {
             try
             {
                 // A missing or unparsable setting makes Parse throw, and MinValue is returned as
                 // the "no date" marker that Month checks.
                 return System.DateTime.Parse(dbutil.DbSetting(Database, "dataEsportazione"));
             }
             catch (System.Exception) { return System.DateTime.MinValue; }
         }

         /// <summary>
         /// Mese e anno dell'edizione dei dati, dalla data di esportazione
         /// </summary>
         public static string Month(string Database)
         {
             System.DateTime data = ExportDateFormatG(Database);
             if (data.Equals(System.DateTime.MinValue))
                 return "Non disponibile";
             // Full month name and four-digit year, in the current culture.
             return data.ToString("MMMM yyyy");
         }

         private string DbSetting(string DatabaseName, string field)
        {
            // This stays the result unless exactly one row matches.
            string res = "Non disponibile";

             try
            {
            // Doubles single quotes so the field name stays inside the SQL literal.
            string safeField = field == null ? "" : field.Replace("'", "''");
            Recordset rs = new Recordset();
            rs.Open("SELECT valore from Settings Where campo = '" + safeField + "'", GetConnection(DatabaseName), LockType.ReadOnly);
            if (rs.Count == 1)
            {
                res = rs[0]["valore"].ToString();
            }
            rs.Close();
            rs.Dispose();
             }
            catch (System.Exception)
            {
                return "Non disponibile";
            }
            return res;
        }

        public void Dispose()
        {
            foreach (Connection cnn in connections.Values)
            {
                cnn.Close();
                cnn.Dispose();
            }
        }

        /// <summary>
        /// Removes the entry before closing, so later GetConnection calls return null; unknown
        /// names are ignored.
        /// </summary>
        public void DisposeConnection(string DatabaseName)
        {
            Connection cnn = (Connection)connections[ DatabaseName];
            if (cnn != null)
            {
                connections.Remove(DatabaseName);
                cnn.Close();
                cnn.Dispose();
            }
        }

	}
}
