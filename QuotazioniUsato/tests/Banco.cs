using System.IO;
using InTheHand.AdoceNet;
using it.priradex.pda.utils;
using it.priradex.pda.Tordavik.QuotazioniUsato;

/// <summary>
/// The price database in data\ beside the program, made from the schema and the test rows, or
/// missing; the program's cached path and connection reset before each test.
/// </summary>
static class Banco
{
	public static readonly string Cartella = Path.GetDirectoryName(typeof(MainForm).Assembly.Location) + "/";

	public static void Prepara(bool conDatabase)
	{
		Dbutil.getInstance().DisposeConnection(QuotazioniUsatoApp.DBNAME);
		Finestre.Statico(typeof(QuotazioniUsatoApp), "datapath", null);
		string file = Cartella + "data/DBUSATO";
		Directory.CreateDirectory(Cartella + "data");
		File.Delete(file);
		if (!conDatabase)
			return;
		File.WriteAllBytes(file, new byte[0]);
		Connection conn = new Connection();
		conn.Open(file);
		conn.ExecuteNonQuery(File.ReadAllText(Cartella + "DBUSATO.sql"));
		conn.ExecuteNonQuery(File.ReadAllText(Cartella + "DBUSATO_Test.sql"));
		conn.Dispose();
	}

	/// <summary>What MainForm does on Load before the search opens.</summary>
	public static void Connetti()
	{
		Prepara(true);
		new StorageInfo();
		Dbutil.getInstance().AddConnection(QuotazioniUsatoApp.DBNAME, QuotazioniUsatoApp.DataPath + QuotazioniUsatoApp.DBNAME);
	}
}
