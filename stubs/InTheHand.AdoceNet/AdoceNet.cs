// Stand-in for InTheHand.AdoceNet, the ADOCE library over Pocket Access .cdb files, which no
// package serves. A .cdb here is a SQLite file; the work is handed to Mono.Data.Sqlite. Only the
// members that the three programs call are here. The given SQL is Access's dialect: #MM/dd/yyyy#
// date literals, month first as Access reads them, become 'yyyy-MM-dd' text, a column named
// DEFAULT is quoted, and "= True" matches a Yes/No flag that holds -1 for true, as Access stores
// it ("= False" is SQLite's 0 already).
using System;
using System.Collections.Generic;
using System.IO;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace InTheHand.AdoceNet
{
	public enum LockType
	{
		ReadOnly = 1,
		adLockReadOnly = 1,
		adLockOptimistic = 3
	}

	public static class ObjectState
	{
		public const int adStateClosed = 0;
		public const int adStateOpen = 1;
	}

	public class Connection : IDisposable
	{
		private SqliteConnection sqlite;

		public void Open(string path)
		{
			string file = LocalPath(path);
			if (!File.Exists(file))
				throw new FileNotFoundException("Database non trovato", file);
			sqlite = new SqliteConnection("Data Source=" + file + ";FailIfMissing=True");
			sqlite.Open();
		}

		public int ExecuteNonQuery(string sql)
		{
			using (SqliteCommand cmd = Command(sql))
				return cmd.ExecuteNonQuery();
		}

		internal SqliteCommand Command(string sql)
		{
			SqliteCommand cmd = sqlite.CreateCommand();
			cmd.CommandText = AccessToSqlite(sql);
			return cmd;
		}

		public void Close()
		{
			if (sqlite != null)
				sqlite.Close();
		}

		public void Dispose()
		{
			Close();
			if (sqlite != null)
				sqlite.Dispose();
			sqlite = null;
		}

		private static string LocalPath(string path)
		{
			if (path.StartsWith("file:", StringComparison.OrdinalIgnoreCase))
				path = "/" + path.Substring(5).TrimStart('/');
			return path.Replace('\\', '/');
		}

		private static readonly Regex AccessDate = new Regex(@"#(\d{1,2})/(\d{1,2})/(\d{4})#");
		private static readonly Regex DefaultColumn = new Regex(@"(?<![\w""])DEFAULT(?![\w""])", RegexOptions.IgnoreCase);
		private static readonly Regex FlagTrue = new Regex(@"=\s*True\b", RegexOptions.IgnoreCase);

		private static string AccessToSqlite(string sql)
		{
			sql = AccessDate.Replace(sql, m => "'" + m.Groups[3].Value + "-" + m.Groups[1].Value.PadLeft(2, '0') + "-" + m.Groups[2].Value.PadLeft(2, '0') + "'");
			sql = FlagTrue.Replace(sql, "<> 0");
			return DefaultColumn.Replace(sql, "\"DEFAULT\"");
		}
	}

	public class Field
	{
		private readonly string name;
		private readonly object value;

		internal Field(string name, object value)
		{
			this.name = name;
			this.value = value;
		}

		public string Name { get { return name; } }

		public object Value { get { return value; } }

		public override string ToString()
		{
			return value.ToString();
		}
	}

	public class FieldCollection
	{
		private readonly Field[] fields;

		internal FieldCollection(Field[] fields)
		{
			this.fields = fields;
		}

		public int Count { get { return fields.Length; } }

		public Field this[int index] { get { return fields[index]; } }

		public Field this[string name]
		{
			get
			{
				foreach (Field f in fields)
					if (string.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
						return f;
				throw new IndexOutOfRangeException("Campo non trovato: " + name);
			}
		}
	}

	/// <summary>
	/// Reads the whole result of a query on Open; the cursor moves over the rows kept in memory.
	/// </summary>
	public class Recordset : IDisposable
	{
		private List<FieldCollection> rows = new List<FieldCollection>();
		private int position;
		private int state = ObjectState.adStateClosed;

		public void Open(string sql, Connection connection, LockType lockType)
		{
			Open(sql, connection, lockType, System.Data.CommandType.Text);
		}

		public void Open(string sql, Connection connection, LockType lockType, System.Data.CommandType commandType)
		{
			rows = new List<FieldCollection>();
			using (SqliteCommand cmd = connection.Command(sql))
			using (SqliteDataReader reader = cmd.ExecuteReader())
			{
				while (reader.Read())
				{
					Field[] fields = new Field[reader.FieldCount];
					for (int i = 0; i < fields.Length; i++)
						fields[i] = new Field(reader.GetName(i), reader.GetValue(i));
					rows.Add(new FieldCollection(fields));
				}
			}
			position = 0;
			state = ObjectState.adStateOpen;
		}

		public int State { get { return state; } }

		public int Count { get { return rows.Count; } }

		public bool EOF { get { return position >= rows.Count; } }

		public void MoveNext()
		{
			if (position < rows.Count)
				position++;
		}

		/// <summary>1-based, as in ADO.</summary>
		public int AbsolutePosition
		{
			get { return position + 1; }
			set { position = value - 1; }
		}

		public FieldCollection Fields { get { return rows[position]; } }

		public FieldCollection this[int row] { get { return rows[row]; } }

		public void Close()
		{
			rows = new List<FieldCollection>();
			state = ObjectState.adStateClosed;
		}

		public void Dispose()
		{
			Close();
		}
	}
}
