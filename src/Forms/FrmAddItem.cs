using System;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.Windows.Forms;

namespace Project3.Forms
{
    /// <summary>
    /// Adds an item with its category (from CategoryTable) and price to ItemsTable, from which
    /// the sale screen sells.
    /// </summary>
    public class FrmAddItem : Form
    {
        FrmMainBoard frm;
        OleDbCommand cmd;
        OleDbDataAdapter daCategory;
        DataTable dtCategory = new DataTable();

        public FrmAddItem(FrmMainBoard frm)
        {
            this.frm = frm;
            InitializeComponent();
            try
            {
                daCategory = new OleDbDataAdapter("Select CategoryName From CategoryTable Order By CategoryName", General.conn);
                daCategory.Fill(dtCategory);
                cmbCategory.DataSource = dtCategory;
                cmbCategory.DisplayMember = "CategoryName";
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            try
            {
                double price;
                if (txtItemName.Text.Trim() == "" || cmbCategory.SelectedIndex < 0)
                {
                    MessageBox.Show(General.Language == "ar-JO" ? "الرجاء ادخال اسم المادة واختيار الصنف" : "Please enter the item name and pick a category");
                    return;
                }
                if (!double.TryParse(txtPrice.Text, out price))
                {
                    MessageBox.Show(General.Language == "ar-JO" ? "السعر يجب ان يكون رقما" : "The price must be a number");
                    return;
                }
                cmd = new OleDbCommand("Insert Into ItemsTable (ItemName, CategoryName, Price) Values (?,?,?)", General.conn);
                cmd.Parameters.AddWithValue("@ItemName", txtItemName.Text.Trim());
                cmd.Parameters.AddWithValue("@CategoryName", cmbCategory.GetItemText(cmbCategory.SelectedItem));
                cmd.Parameters.AddWithValue("@Price", price);
                General.conn.Open();
                cmd.ExecuteNonQuery();
                General.conn.Close();
                txtItemName.Text = "";
                txtPrice.Text = "";
                MessageBox.Show(General.Language == "ar-JO" ? "تمت اضافة المادة" : "The item was added");
            }
            catch (Exception ex)
            {
                General.conn.Close();
                MessageBox.Show(ex.Message);
            }
        }

        private void FrmAddItem_FormClosed(object sender, FormClosedEventArgs e)
        {
            frm.EnableMenuStrip = true;
        }

        private void InitializeComponent()
        {
            txtItemName = new TextBox { Name = "txtItemName", Location = new Point(150, 20), Width = 220 };
            cmbCategory = new ComboBox { Name = "cmbCategory", Location = new Point(150, 60), Width = 220, DropDownStyle = ComboBoxStyle.DropDownList };
            txtPrice = new TextBox { Name = "txtPrice", Location = new Point(150, 100), Width = 120 };
            btnAdd = new Button { Name = "btnAdd", Text = "Add", Location = new Point(150, 145), Size = new Size(120, 40), Image = Properties.Resources.apps, TextImageRelation = TextImageRelation.ImageBeforeText };
            btnAdd.Click += new EventHandler(btnAdd_Click);
            Controls.AddRange(new Control[] {
                new Label { Text = "Item Name", Location = new Point(20, 23), AutoSize = true },
                new Label { Text = "Category", Location = new Point(20, 63), AutoSize = true },
                new Label { Text = "Price", Location = new Point(20, 103), AutoSize = true },
                txtItemName, cmbCategory, txtPrice, btnAdd });
            AcceptButton = btnAdd;
            Font = new Font("Segoe UI", 12F);
            ClientSize = new Size(400, 205);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            Text = "Add Item";
            FormClosed += new FormClosedEventHandler(FrmAddItem_FormClosed);
        }

        TextBox txtItemName;
        ComboBox cmbCategory;
        TextBox txtPrice;
        Button btnAdd;
    }
}
