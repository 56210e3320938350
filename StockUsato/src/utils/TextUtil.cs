using System;

namespace it.priradex.pda.utils
{
	public class TextUtil
	{
		private static readonly char[] numbers ={'1', '2', '3', '4', '5', '6', '7', '8', '9'};

		public static string testoADestra(string testo)
		{
            testo = testo.Length > 0 ? togliZeri(testo) : "";
			int x = 18;
			if (testo.Length > 2)
			{
				x--;
				if (testo.Length > 4)
				{
					x -= 2;
					if (testo.Length > 7)
						x -= 2;
				}
			}
			if (testo.Length < x)
				return testo.PadLeft(x, ' ');
			else
			return testo;
		}

		public static string objectADestra(object obj)
		{
			try
			{
				return testoADestra(Double.Parse(obj.ToString()).ToString("0,000.00"));
			}
			catch(Exception)
			{
				return obj.ToString();
			}
		}

		public static string euroFormat(string text)
		{
			if (text.Length == 0)
			{
				return "0,00";
			}
			if (text.IndexOf(",") == -1)
				text += ",00";
			else if (text.IndexOf(",") == text.Length-2)
				text += "0";
			if(text.IndexOf(".")==-1 && text.Length > 6)
				text = text.Substring(0, text.Length-6) + "." + text.Substring(text.Length-6);
			return text;
		}

		public static string togliZeri(string zerostring)
		{
            if (zerostring.StartsWith("0"))
			{
				if (zerostring.IndexOfAny(numbers) == -1)
					return "0";
				// An amount below one keeps the zero before its decimal comma: "0.000,50" is "0,50".
				if (zerostring.IndexOf(',') != -1 && zerostring.IndexOf(',') < zerostring.IndexOfAny(numbers))
					return zerostring.Remove(0, zerostring.IndexOf(',') - 1);
				return zerostring.Remove(0, zerostring.IndexOfAny(numbers));
			}
			return zerostring;
		}
		/// <summary>
		/// metodo applicato per risolvere il problema dei codice infocar wagon
		/// </summary>
		public static string SwapCodiceInfocar(string code)
		{
			return code.Substring(6)+code.Substring(0,6);
		}
		
		/// <summary>
		/// togli le parti di modello superflue ke contengono troppi spazi
		/// </summary>
		public static string ResizeModello(string input)
		{
			int i = input.IndexOf("   ");
			if (i < 0)
				return input;
			return input.Substring(0, i);
		}

		/// <summary>
		/// put the apex around string
		/// </summary>
		public static string SurroundedWithApex(string str)
		{
			if (str.Equals("")) 
				return "''";
			if (!str.StartsWith("'")) 
				str=str.Insert(0, "'");
			if (!str.EndsWith("'")) 
				str+="'";
			return str;
		}
	}
}
