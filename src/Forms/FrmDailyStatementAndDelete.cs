using System;
using System.Data;
using System.Data.OleDb;
using System.Windows.Forms;

namespace Project3.Forms
{
    /// <summary>
    /// Today's bills with their total. Delete moves the selected bill to BillDeletedHistory with
    /// its total, date and user, and out of BillSoldTable.
    /// </summary>
    public class FrmDailyStatementAndDelete : FrmListBase
    {
        Button btnDelete = new Button();
        OleDbCommand cmdHistory, cmdDelete;

        public FrmDailyStatementAndDelete(FrmMainBoard frm) : base(frm, "Daily Sales With Delete", "TotalPrice", "Discount")
        {
            btnDelete.Name = "btnDelete";
            btnDelete.Text = "Delete";
            btnDelete.AutoSize = true;
            btnDelete.Click += btnDelete_Click;
            pnlTop.Controls.Add(btnDelete);
            LoadBills();
        }

        private void LoadBills()
        {
            LoadRows("Select ID, TotalPrice, Discount, UserName, BillDate From BillSoldTable Where BillDate >= ? Order By BillDate", DateTime.Today);
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            if (dgvRows.CurrentRow == null)
            {
                return;
            }
            DataRow bill = ((DataRowView)dgvRows.CurrentRow.DataBoundItem).Row;
            cmdHistory = new OleDbCommand("INSERT INTO BillDeletedHistory (TotalPrice, BillDate, UserName) Values (?,?,?)", General.conn);
            cmdHistory.Parameters.AddWithValue("@TotalPrice", bill["TotalPrice"]);
            cmdHistory.Parameters.Add("@BillDate", OleDbType.Date).Value = bill["BillDate"];
            cmdHistory.Parameters.AddWithValue("@UserName", bill["UserName"]);
            cmdDelete = new OleDbCommand("Delete From BillSoldTable Where ID=?", General.conn);
            cmdDelete.Parameters.AddWithValue("@ID", bill["ID"]);
            General.conn.Open();
            cmdHistory.ExecuteNonQuery();
            cmdDelete.ExecuteNonQuery();
            General.conn.Close();
            LoadBills();
        }
    }
}
