// Shared by the C# test projects: members the forms keep private, read as the forms hold them;
// focus and click events raised as a user raises them; modal windows answered, so that no test
// waits on one.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

public static class Finestre
{
	private const BindingFlags Tutti = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static;

	public static T Campo<T>(object oggetto, string nome)
	{
		return (T)oggetto.GetType().GetField(nome, Tutti).GetValue(oggetto);
	}

	public static void Statico(Type tipo, string nome, object valore)
	{
		tipo.GetField(nome, Tutti).SetValue(null, valore);
	}

	public static void Evento(Control controllo, string metodo)
	{
		typeof(Control).GetMethod(metodo, Tutti, null, new[] { typeof(EventArgs) }, null).Invoke(controllo, new object[] { EventArgs.Empty });
	}

	/// <summary>Focus enters the field, the text is typed, focus leaves it.</summary>
	public static void Scrivi(TextBox campo, string testo)
	{
		Evento(campo, "OnGotFocus");
		campo.Text = testo;
		Evento(campo, "OnLostFocus");
	}
}

/// <summary>
/// While it lives, runs an action on each window of the named type once it is shown. One to a
/// kind of window: a modal window opened from another's action gets its own.
/// </summary>
public class Quando : IDisposable
{
	private readonly Timer orologio = new Timer();
	private readonly HashSet<Form> visti = new HashSet<Form>();
	private readonly string tipo;
	private readonly Action<Form> azione;

	public Quando(string tipo, Action<Form> azione)
	{
		this.tipo = tipo;
		this.azione = azione;
		orologio.Interval = 20;
		orologio.Tick += delegate
		{
			foreach (Form finestra in Application.OpenForms.Cast<Form>().ToList())
				if (finestra.GetType().Name == this.tipo && finestra.Visible && visti.Add(finestra))
					this.azione(finestra);
		};
		orologio.Start();
	}

	/// <summary>Answers every message box with the button and keeps their texts.</summary>
	public static Quando MessageBox(DialogResult bottone, List<string> messaggi)
	{
		return new Quando("MessageBoxForm", box =>
		{
			messaggi.Add(Finestre.Campo<string>(box, "msgbox_text"));
			box.DialogResult = bottone;
		});
	}

	public void Dispose()
	{
		orologio.Dispose();
	}
}
