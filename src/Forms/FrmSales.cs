/*
 * Item names and prices are read once when the form is built and bound to a drop-down list. Each
 * Add appends a computed line to an in-memory table that the grid shows. ShowTotal both refreshes
 * the total label and returns the amount, and it runs after every Add and every change of the
 * discount text. Saving writes only the bill's totals, not its lines, then empties the lines for
 * the next bill.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.Windows.Forms;

namespace Project3.Forms
{
    /// <summary>
    /// The sale screen. The cashier adds items with a quantity, sees the lines and the total, may
    /// give a discount, and saves the bill as one BillSoldTable row whose TotalPrice is what the
    /// customer pays: the lines less the discount. The board shows it modal.
    /// </summary>
    public class FrmSales : Form
    {
        FrmMainBoard frmMainBoard;
        OleDbCommand cmd;
        OleDbDataAdapter daItems;
        DataTable dtItems = new DataTable();
        DataTable dtLines = new DataTable();
        ComboBox cmbItem = new ComboBox();
        TextBox txtQuantity = new TextBox();
        TextBox txtDiscount = new TextBox();
        Button btnAdd = new Button();
        Button btnSave = new Button();
        DataGridView dgvLines = new DataGridView();
        Label lblTotal = new Label();

        public FrmSales(FrmMainBoard frm)
        {
            frmMainBoard = frm;
            InitializeComponent();
            // Items added to ItemsTable while this form is open do not appear until the form is
            // built again.
            daItems = new OleDbDataAdapter("Select ItemName, Price From ItemsTable Order By ItemName", General.conn);
            daItems.Fill(dtItems);
            // Bound to a DataTable, each entry is a DataRowView, which btnAdd_Click casts
            // SelectedItem to.
            cmbItem.DataSource = dtItems;
            cmbItem.DisplayMember = "ItemName";
            dtLines.Columns.Add("ItemName", typeof(string));
            dtLines.Columns.Add("Price", typeof(double));
            dtLines.Columns.Add("Quantity", typeof(double));
            dtLines.Columns.Add("Total", typeof(double));
            dgvLines.DataSource = dtLines;
        }

        private void InitializeComponent()
        {
            FlowLayoutPanel pnlTop = new FlowLayoutPanel();
            FlowLayoutPanel pnlBottom = new FlowLayoutPanel();
            cmbItem.Name = "cmbItem";
            cmbItem.DropDownStyle = ComboBoxStyle.DropDownList;
            cmbItem.Width = 250;
            txtQuantity.Name = "txtQuantity";
            txtQuantity.Text = "1";
            txtDiscount.Name = "txtDiscount";
            txtDiscount.Text = "0";
            txtDiscount.TextChanged += (sender, e) => ShowTotal();
            btnAdd.Name = "btnAdd";
            btnAdd.Text = "Add";
            btnAdd.AutoSize = true;
            btnAdd.Click += btnAdd_Click;
            btnSave.Name = "btnSave";
            btnSave.Text = "Save";
            btnSave.AutoSize = true;
            btnSave.Click += btnSave_Click;
            lblTotal.Name = "lblTotal";
            lblTotal.AutoSize = true;
            lblTotal.Font = new Font("Segoe UI", 14F, FontStyle.Bold);
            pnlTop.Dock = DockStyle.Top;
            pnlTop.Height = 36;
            pnlTop.Controls.AddRange(new Control[] {
                new Label { Text = "Item", AutoSize = true }, cmbItem,
                new Label { Text = "Quantity", AutoSize = true }, txtQuantity, btnAdd });
            pnlBottom.Dock = DockStyle.Bottom;
            pnlBottom.Height = 40;
            pnlBottom.Controls.AddRange(new Control[] {
                new Label { Text = "Discount", AutoSize = true }, txtDiscount, btnSave,
                new Label { Text = "Total", AutoSize = true }, lblTotal });
            dgvLines.Name = "dgvLines";
            dgvLines.Dock = DockStyle.Fill;
            dgvLines.ReadOnly = true;
            dgvLines.AllowUserToAddRows = false;
            dgvLines.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            Controls.Add(dgvLines);
            Controls.Add(pnlTop);
            Controls.Add(pnlBottom);
            Font = new Font("Segoe UI", 10F);
            ClientSize = new Size(700, 450);
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Sale Screen";
            FormClosed += (sender, e) => frmMainBoard.EnableMenuStrip = true;
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            double quantity;
            if (!double.TryParse(txtQuantity.Text, out quantity))
            {
                MessageBox.Show(General.Language == "ar-JO" ? "الكمية يجب ان تكون رقما" : "The quantity must be a number");
                return;
            }
            // With an empty item list there is no selection, and Add does nothing.
            if (cmbItem.SelectedItem == null)
            {
                return;
            }
            DataRowView item = (DataRowView)cmbItem.SelectedItem;
            double price = Convert.ToDouble(item["Price"]);
            // Example: price 2.50 and quantity 3 add a line whose Total is 7.50; ShowTotal sums
            // only this Total column.
            dtLines.Rows.Add(item["ItemName"], price, quantity, price * quantity);
            ShowTotal();
        }

        /// <summary>The lines' sum less the discount; a discount that is not a number counts as 0 here.</summary>
        private double ShowTotal()
        {
            double total = 0, discount;
            foreach (DataRow line in dtLines.Rows)
            {
                total = total + Convert.ToDouble(line["Total"]);
            }
            double.TryParse(txtDiscount.Text, out discount);
            // Example: lines of 7.50 and 4.00 with a discount of 1.5 show 10.00, formatted with
            // two decimals.
            lblTotal.Text = string.Format("{0:N2}", total - discount);
            return total - discount;
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            double discount;
            if (dtLines.Rows.Count == 0)
            {
                MessageBox.Show(General.Language == "ar-JO" ? "الفاتورة فارغة" : "The bill is empty");
                return;
            }
            // Unlike ShowTotal, saving refuses a discount that does not parse, so 0 is never
            // stored in its place.
            if (!double.TryParse(txtDiscount.Text, out discount))
            {
                MessageBox.Show(General.Language == "ar-JO" ? "الخصم يجب ان يكون رقما" : "The discount must be a number");
                return;
            }
            cmd = new OleDbCommand("INSERT INTO BillSoldTable (TotalPrice, Discount, UserName, BillDate) Values (?,?,?,?)", General.conn);
            // ShowTotal is called again so the saved TotalPrice is the lines' sum less this same
            // discount.
            cmd.Parameters.AddWithValue("@TotalPrice", ShowTotal());
            cmd.Parameters.AddWithValue("@Discount", discount);
            cmd.Parameters.AddWithValue("@UserName", General.UsernName);
            cmd.Parameters.Add("@BillDate", OleDbType.Date).Value = DateTime.Now;
            General.conn.Open();
            cmd.ExecuteNonQuery();
            General.conn.Close();
            dtLines.Clear();
            txtDiscount.Text = "0";
        }
    }
}
