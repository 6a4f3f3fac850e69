using System;
using System.Data.OleDb;
using System.Drawing;
using System.Windows.Forms;

namespace Project3.Forms
{
    /// <summary>
    /// Records an expense for the logged-in user, dated now. The close-cash slip sums the
    /// expenses from the shift start on.
    /// </summary>
    public class FrmExensesItem : Form
    {
        FrmMainBoard frm;
        OleDbCommand cmd;

        public FrmExensesItem(FrmMainBoard frm)
        {
            this.frm = frm;
            InitializeComponent();
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            try
            {
                double amount;
                if (txtExpensesItem.Text.Trim() == "")
                {
                    MessageBox.Show(General.Language == "ar-JO" ? "الرجاء ادخال بند المصروف" : "Please enter what the expense is for");
                    return;
                }
                if (!double.TryParse(txtExpensesAmount.Text, out amount))
                {
                    MessageBox.Show(General.Language == "ar-JO" ? "المبلغ يجب ان يكون رقما" : "The amount must be a number");
                    return;
                }
                cmd = new OleDbCommand("Insert Into ExpensesTable (ExpensesItem, ExpensesAmount, ExpensesDate, UserName) Values (?,?,?,?)", General.conn);
                cmd.Parameters.AddWithValue("@ExpensesItem", txtExpensesItem.Text.Trim());
                cmd.Parameters.AddWithValue("@ExpensesAmount", amount);
                cmd.Parameters.Add("@ExpensesDate", OleDbType.Date).Value = DateTime.Now;
                cmd.Parameters.AddWithValue("@UserName", General.UsernName);
                General.conn.Open();
                cmd.ExecuteNonQuery();
                General.conn.Close();
                txtExpensesItem.Text = "";
                txtExpensesAmount.Text = "";
                MessageBox.Show(General.Language == "ar-JO" ? "تمت اضافة المصروف" : "The expense was added");
            }
            catch (Exception ex)
            {
                General.conn.Close();
                MessageBox.Show(ex.Message);
            }
        }

        private void FrmExensesItem_FormClosed(object sender, FormClosedEventArgs e)
        {
            frm.EnableMenuStrip = true;
        }

        private void InitializeComponent()
        {
            txtExpensesItem = new TextBox { Name = "txtExpensesItem", Location = new Point(130, 20), Width = 240 };
            txtExpensesAmount = new TextBox { Name = "txtExpensesAmount", Location = new Point(130, 60), Width = 120 };
            btnAdd = new Button { Name = "btnAdd", Text = "Add", Location = new Point(130, 105), Size = new Size(120, 40), Image = Properties.Resources.money_bag, TextImageRelation = TextImageRelation.ImageBeforeText };
            btnAdd.Click += new EventHandler(btnAdd_Click);
            Controls.AddRange(new Control[] {
                new Label { Text = "Expense", Location = new Point(20, 23), AutoSize = true },
                new Label { Text = "Amount", Location = new Point(20, 63), AutoSize = true },
                txtExpensesItem, txtExpensesAmount, btnAdd });
            AcceptButton = btnAdd;
            Font = new Font("Segoe UI", 12F);
            ClientSize = new Size(400, 165);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            Text = "Add Expense";
            FormClosed += new FormClosedEventHandler(FrmExensesItem_FormClosed);
        }

        TextBox txtExpensesItem;
        TextBox txtExpensesAmount;
        Button btnAdd;
    }
}
