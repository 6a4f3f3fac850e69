/*
 * The Save button is the form's one action: it checks the amount, then inserts a single row
 * through the shared connection, which it opens just for that command. The user name written is
 * whatever General.UsernName holds at the moment of saving, and closing the form re-enables the
 * board's menu.
 */
using System;
using System.Data.OleDb;
using System.Drawing;
using System.Windows.Forms;

namespace Project3.Forms
{
    /// <summary>
    /// A request's details and amount add a RequestAndDeliveryTable row dated now for the user.
    /// </summary>
    public class FrmRequestAndDelivery : Form
    {
        FrmMainBoard frmMainBoard;
        OleDbCommand cmd;
        TextBox txtDetails = new TextBox();
        TextBox txtAmount = new TextBox();
        Button btnSave = new Button();

        public FrmRequestAndDelivery(FrmMainBoard frm)
        {
            frmMainBoard = frm;
            txtDetails.Name = "txtDetails";
            txtDetails.Width = 300;
            txtAmount.Name = "txtAmount";
            btnSave.Name = "btnSave";
            btnSave.Text = "Save";
            btnSave.AutoSize = true;
            btnSave.Click += btnSave_Click;
            FlowLayoutPanel pnl = new FlowLayoutPanel { Dock = DockStyle.Fill, Padding = new Padding(10) };
            pnl.Controls.AddRange(new Control[] {
                new Label { Text = "Details", AutoSize = true }, txtDetails,
                new Label { Text = "Amount", AutoSize = true }, txtAmount, btnSave });
            Controls.Add(pnl);
            Font = new Font("Segoe UI", 10F);
            ClientSize = new Size(650, 60);
            Text = "Request And Delivery";
            FormClosed += (sender, e) => frmMainBoard.EnableMenuStrip = true;
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            double amount;
            // TryParse follows the current culture's decimal separator; when it fails nothing is
            // written and both boxes keep their text.
            if (!double.TryParse(txtAmount.Text, out amount))
            {
                MessageBox.Show(General.Language == "ar-JO" ? "المبلغ يجب ان يكون رقما" : "The amount must be a number");
                return;
            }
            // The four ? are filled by position, in the order the parameters are added below,
            // which matches the column list.
            cmd = new OleDbCommand("INSERT INTO RequestAndDeliveryTable (Details, Amount, RequestDate, UserName) Values (?,?,?,?)", General.conn);
            cmd.Parameters.AddWithValue("@Details", txtDetails.Text);
            cmd.Parameters.AddWithValue("@Amount", amount);
            cmd.Parameters.Add("@RequestDate", OleDbType.Date).Value = DateTime.Now;
            cmd.Parameters.AddWithValue("@UserName", General.UsernName);
            General.conn.Open();
            cmd.ExecuteNonQuery();
            General.conn.Close();
            // The boxes are cleared only after the insert has run, so the next request starts
            // empty.
            txtDetails.Clear();
            txtAmount.Clear();
        }
    }
}
