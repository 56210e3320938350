/*
 * Test scaffold for the stock program. It prepares the data folder beside the program and runs
 * StockUsatoApp.Main through reflection, with the start screen driven by a callback and closed
 * with Esci. Message boxes raised during a run are answered OK and collected. Righe and Esegui
 * read and change the database file through their own connections.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using InTheHand.AdoceNet;
using it.priradex.pda.utils;
using it.priradex.pda.Tordavik.StockUsato;

/// <summary>
/// The data folder beside the program (UTRA.TXT and Stockppc.cdb as each test wants them), and
/// StockUsatoApp.Main run from its start, the start screen driven and closed with Esci.
/// </summary>
static class Banco
{
	public static readonly string Dati = Path.GetDirectoryName(typeof(StockUsatoApp).Assembly.Location) + "/data/";
	public static readonly string Database = Dati + StockUsatoApp.DbFileName;

	public static void Prepara(string utra, bool conDatabase)
	{
		// The program's connection and its datapath static are reset, so each run opens the files
		// prepared here.
		Dbutil.getInstance().DisposeConnection(StockUsatoApp.DbName);
		Finestre.Statico(typeof(StockUsatoApp), "datapath", null);
		File.Delete(Dati + "UTRA.TXT");
		File.Delete(Database + ".old");
		if (!conDatabase)
			File.Delete(Database);
		if (utra != null)
			File.WriteAllText(Dati + "UTRA.TXT", utra);
	}

	public static string Utra
	{
		// The test UTRA.TXT sits one folder above data, beside the program.
		get { return File.ReadAllText(Path.GetDirectoryName(Dati.TrimEnd('/')) + "/UTRA.TXT"); }
	}

	/// <summary>A database imported from the test UTRA.TXT, exported on the given date.</summary>
	public static void Importato(string dataEsportazione)
	{
		// Starting from the test UTRA.TXT with no database yields an imported database, whose
		// export date is then overwritten in SETTINGS.
		Avvia(Utra, false, null);
		Esegui("UPDATE SETTINGS SET valore = '" + dataEsportazione + "'");
	}

	public static void Avvia(string utra, bool conDatabase, Action<MainForm> azione, List<string> messaggi = null)
	{
		Prepara(utra, conDatabase);
		using (Quando.MessageBox(DialogResult.OK, messaggi ?? new List<string>()))
		using (new Quando("MainForm", form =>
		{
			if (azione != null)
				azione((MainForm)form);
			// Esci closes the start screen, which lets Main return and Invoke complete.
			Finestre.Campo<Button>(form, "btnEsci").PerformClick();
		}))
			typeof(StockUsatoApp).GetMethod("Main", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, null);
	}

	public static object[] Righe(string query)
	{
		Connection conn = new Connection();
		conn.Open(Database);
		Recordset rs = new Recordset();
		rs.Open(query, conn, LockType.ReadOnly);
		List<object> righe = new List<object>();
		for (; !rs.EOF; rs.MoveNext())
			righe.Add(rs.Fields[0].Value);
		rs.Close();
		conn.Dispose();
		return righe.ToArray();
	}

	public static void Esegui(string sql)
	{
		Connection conn = new Connection();
		conn.Open(Database);
		conn.ExecuteNonQuery(sql);
		conn.Dispose();
	}
}
