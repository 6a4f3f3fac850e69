using System;
using System.Data.OleDb;
using System.Drawing;
using System.Windows.Forms;

namespace Project3.Forms
{
    /// <summary>
    /// Opens the cashbox for the next shift after Close Cashbox: the opening cash is stored as the
    /// user's Background, with CashState open and CasherDate now, the start from which the next
    /// slip counts.
    /// </summary>
    public class FrmCash : Form
    {
        OleDbCommand cmd;
        TextBox txtBackground = new TextBox();
        Button btnSave = new Button();

        public FrmCash()
        {
            txtBackground.Name = "txtBackground";
            btnSave.Name = "btnSave";
            btnSave.Text = "Save";
            btnSave.AutoSize = true;
            btnSave.Click += btnSave_Click;
            FlowLayoutPanel pnl = new FlowLayoutPanel { Dock = DockStyle.Fill, Padding = new Padding(10) };
            pnl.Controls.AddRange(new Control[] { new Label { Text = "Opening Cash", AutoSize = true }, txtBackground, btnSave });
            Controls.Add(pnl);
            AcceptButton = btnSave;
            Font = new Font("Segoe UI", 10F);
            ClientSize = new Size(420, 60);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Cash";
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            double background;
            if (!double.TryParse(txtBackground.Text, out background))
            {
                MessageBox.Show(General.Language == "ar-JO" ? "المبلغ يجب ان يكون رقما" : "The cash must be a number");
                return;
            }
            cmd = new OleDbCommand("Update CasherTable Set Background=?, CashState=?, CasherDate=? Where UserName =?", General.conn);
            cmd.Parameters.AddWithValue("@Background", background);
            cmd.Parameters.AddWithValue("@CashState", true);
            cmd.Parameters.Add("@CasherDate", OleDbType.Date).Value = DateTime.Now;
            cmd.Parameters.AddWithValue("@UserName", General.UsernName);
            General.conn.Open();
            cmd.ExecuteNonQuery();
            General.conn.Close();
            Close();
        }
    }
}
