/*
 * A small dialog, built in code, that asks for one line of text. OK and Annulla set DialogResult
 * to OK or Cancel, and the caller reads Pressed and InputText afterwards.
 */
using System.Drawing;
using System.Windows.Forms;

namespace it.priradex.pda.utils
{
	/// <summary>
	/// Finestra che chiede un testo: titolo, messaggio, casella con il valore proposto, OK e Annulla.
	/// </summary>
	public class InputBox : Form
	{
		private Label lblPrompt;
		private TextBox txtInput;
		private Button btnOk;
		private Button btnAnnulla;

		public InputBox(string title, string prompt, string defaultText)
		{
			lblPrompt = new Label();
			txtInput = new TextBox();
			btnOk = new Button();
			btnAnnulla = new Button();
			lblPrompt.Location = new Point(5, 10);
			lblPrompt.Size = new Size(225, 30);
			lblPrompt.Text = prompt;
			txtInput.Location = new Point(5, 45);
			txtInput.Size = new Size(225, 20);
			txtInput.Text = defaultText;
			btnOk.Location = new Point(5, 80);
			btnOk.Size = new Size(110, 32);
			btnOk.Text = "OK";
			btnOk.Click += new System.EventHandler(btnOk_Click);
			btnAnnulla.Location = new Point(120, 80);
			btnAnnulla.Size = new Size(110, 32);
			btnAnnulla.Text = "Annulla";
			btnAnnulla.Click += new System.EventHandler(btnAnnulla_Click);
			Controls.Add(lblPrompt);
			Controls.Add(txtInput);
			Controls.Add(btnOk);
			Controls.Add(btnAnnulla);
			Text = title;
		}

		public DialogResult Pressed
		{
			// Pressed is the form's DialogResult, which stays None until a button sets it.
			get { return DialogResult; }
		}

		public string InputText
		{
			get { return txtInput.Text; }
		}

		private void btnOk_Click(object sender, System.EventArgs e)
		{
			// Setting DialogResult on a form shown with ShowDialog closes it, so neither button
			// needs to call Close.
			DialogResult = DialogResult.OK;
		}

		private void btnAnnulla_Click(object sender, System.EventArgs e)
		{
			DialogResult = DialogResult.Cancel;
		}
	}
}
