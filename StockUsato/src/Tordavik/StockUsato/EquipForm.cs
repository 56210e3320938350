/*
 * A read-only, full-screen window that shows the equipment text passed to setText and is closed by
 * Indietro.
 */
using System.Windows.Forms;

namespace it.priradex.pda.Tordavik.StockUsato
{
	/// <summary>
	/// Equipaggiamento dell'auto, una voce per riga
	/// </summary>
	public class EquipForm : Form
	{
		private System.Windows.Forms.Panel pnlTitolo;
		private System.Windows.Forms.Label lblTitolo;
		private System.Windows.Forms.TextBox txtEquip;
		private System.Windows.Forms.Button btnBack;

		public EquipForm()
		{
			InitializeComponent();
		}

		public void setText(string equip)
		{
			// The text is shown as given, so the caller supplies the line breaks between items.
			txtEquip.Text = equip;
		}

		private void InitializeComponent()
		{
			this.pnlTitolo = new System.Windows.Forms.Panel();
			this.lblTitolo = new System.Windows.Forms.Label();
			this.txtEquip = new System.Windows.Forms.TextBox();
			this.btnBack = new System.Windows.Forms.Button();
			// 
			// pnlTitolo
			// 
			this.pnlTitolo.BackColor = System.Drawing.Color.Navy;
			this.pnlTitolo.Controls.Add(this.lblTitolo);
			this.pnlTitolo.Size = new System.Drawing.Size(240, 35);
			// 
			// lblTitolo
			// 
			this.lblTitolo.Font = new System.Drawing.Font("Arial", 10.28572F, System.Drawing.FontStyle.Bold);
			this.lblTitolo.ForeColor = System.Drawing.Color.FromArgb(255, 255, 192);
			this.lblTitolo.Location = new System.Drawing.Point(8, 11);
			this.lblTitolo.Size = new System.Drawing.Size(200, 18);
			this.lblTitolo.Text = "EQUIPAGGIAMENTO";
			// 
			// txtEquip
			// 
			this.txtEquip.Font = new System.Drawing.Font("Arial", 8.703297F, System.Drawing.FontStyle.Regular);
			this.txtEquip.Location = new System.Drawing.Point(5, 40);
			this.txtEquip.Multiline = true;
			this.txtEquip.ReadOnly = true;
			this.txtEquip.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			this.txtEquip.Size = new System.Drawing.Size(230, 230);
			// 
			// btnBack
			// 
			this.btnBack.Location = new System.Drawing.Point(5, 277);
			this.btnBack.Size = new System.Drawing.Size(110, 32);
			this.btnBack.Text = "Indietro";
			this.btnBack.Click += new System.EventHandler(this.btnBack_Click);
			// 
			// EquipForm
			// 
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.BackColor = System.Drawing.Color.Navy;
			this.ClientSize = new System.Drawing.Size(240, 320);
			this.ControlBox = false;
			this.Controls.Add(this.pnlTitolo);
			this.Controls.Add(this.txtEquip);
			this.Controls.Add(this.btnBack);
			this.Text = "Equipaggiamento";
			this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
		}

		private void btnBack_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}
	}
}
