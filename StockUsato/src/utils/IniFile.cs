using System.Collections;
using System.IO;

namespace it.priradex.pda.utils
{
	/// <summary>
	/// File di impostazioni con una riga "chiave=valore" per ogni voce.
	/// </summary>
	public class IniFile
	{
		private readonly string fileName;
		private readonly Hashtable values = new Hashtable();
		private readonly ArrayList keys = new ArrayList();

		public IniFile(string FileName)
		{
			fileName = FileName;
			foreach (string line in File.ReadAllLines(fileName))
			{
				int equal = line.IndexOf('=');
				if (equal > 0)
					setValue(line.Substring(0, equal).Trim(), line.Substring(equal + 1).Trim());
			}
		}

		/// <summary>
		/// Valore della chiave, stringa vuota se non presente
		/// </summary>
		public string getValue(string key)
		{
			return values.Contains(key) ? (string)values[key] : "";
		}

		public void setValue(string key, string value)
		{
			if (!values.Contains(key))
				keys.Add(key);
			values[key] = value;
		}

		public void saveSettings()
		{
			using (StreamWriter sw = new StreamWriter(fileName))
				foreach (string key in keys)
					sw.WriteLine(key + "=" + values[key]);
		}
	}
}
