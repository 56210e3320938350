using System;
using System.IO;

namespace it.priradex.pda.Tordavik.StockUsato
{
    public class UtraDateChecker
    {
		private static string configFileDate="";

		public static bool mustImport(string utraFileName)
		{
			if (!File.Exists(utraFileName))
			{
				return false;
			}

			DateTime newdate = File.GetCreationTime(utraFileName);
			configFileDate = newdate.ToString("G");

			//database non trovato
			if (StockUsatoApp.DataPath.Equals(""))
			{
				return true;
			}

			//SE esiste gia' un DB
			utils.Dbutil.getInstance().AddConnection(StockUsatoApp.DbName, StockUsatoApp.DataPath + StockUsatoApp.DbFileName);
			
			DateTime olddate = utils.Dbutil.ExportDateFormatG(StockUsatoApp.DbName);
			
			//il formato del db e' errato
			if (olddate.Equals(DateTime.MinValue) || newdate.Equals(DateTime.MinValue))
			{
				return true;
			}
			//il file di import e' piu' recente, al secondo: la data salvata non ne ha le frazioni
			if (newdate.CompareTo(olddate.AddSeconds(1)) >= 0)
			{
				utils.Dbutil.getInstance().DisposeConnection(StockUsatoApp.DbName);
				
				return true;
			}
			return false;
		}

		public static string ConfigFileDate
		{
			get{return configFileDate;}
		}

		private static DateTime getDateTimeFrom(string date)
		{
			if (date.Equals(""))
				return DateTime.MinValue;
			try
			{
				int day = int.Parse(date.Substring(0, date.IndexOf("/")));
				date = date.Substring(date.IndexOf("/")+1);
				int mon = int.Parse(date.Substring(0, date.IndexOf("/")));
				date = date.Substring(date.IndexOf("/")+1);
				int year = int.Parse(date);
				return new DateTime(year, mon, day);
			}
			catch (FormatException)
			{
				return DateTime.MinValue;
			}
		}
	} 
}
