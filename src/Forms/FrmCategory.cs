using System;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.Windows.Forms;

namespace Project3.Forms
{
    /// <summary>
    /// Lists CategoryTable and adds, renames or deletes a category. Picking a category in the
    /// list puts its name in the box, where it can be typed over for a rename.
    /// </summary>
    public class FrmCategory : Form
    {
        FrmMainBoard frm;
        OleDbCommand cmd;
        OleDbDataAdapter daCategory;
        DataTable dtCategory = new DataTable();

        public FrmCategory(FrmMainBoard frm)
        {
            this.frm = frm;
            InitializeComponent();
            LoadCategories();
        }

        private void LoadCategories()
        {
            dtCategory = new DataTable();
            daCategory = new OleDbDataAdapter("Select CategoryName From CategoryTable Order By CategoryName", General.conn);
            daCategory.Fill(dtCategory);
            lstCategory.DataSource = dtCategory;
            lstCategory.DisplayMember = "CategoryName";
            lstCategory.ClearSelected();
            txtCategoryName.Text = "";
        }

        /// <summary>
        /// Runs one statement with the box's name and, where given, the selected name, then
        /// reloads the list. Add needs only the box, rename both, delete only the selection.
        /// </summary>
        private void Execute(string sql, bool needName, bool needSelected)
        {
            try
            {
                if ((needName && txtCategoryName.Text.Trim() == "") || (needSelected && lstCategory.SelectedIndex < 0))
                {
                    MessageBox.Show(General.Language == "ar-JO" ? "الرجاء ادخال اسم الصنف او اختياره من القائمة" : "Please type a category name or pick one from the list");
                    return;
                }
                cmd = new OleDbCommand(sql, General.conn);
                if (needName)
                    cmd.Parameters.AddWithValue("@CategoryName", txtCategoryName.Text.Trim());
                if (needSelected)
                    cmd.Parameters.AddWithValue("@OldCategoryName", lstCategory.GetItemText(lstCategory.SelectedItem));
                General.conn.Open();
                cmd.ExecuteNonQuery();
                General.conn.Close();
                LoadCategories();
            }
            catch (Exception ex)
            {
                General.conn.Close();
                MessageBox.Show(ex.Message);
            }
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            Execute("Insert Into CategoryTable (CategoryName) Values (?)", true, false);
        }

        private void btnEdit_Click(object sender, EventArgs e)
        {
            Execute("Update CategoryTable Set CategoryName=? Where CategoryName=?", true, true);
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            Execute("Delete From CategoryTable Where CategoryName=?", false, true);
        }

        private void lstCategory_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (lstCategory.SelectedIndex >= 0)
                txtCategoryName.Text = lstCategory.GetItemText(lstCategory.SelectedItem);
        }

        private void FrmCategory_FormClosed(object sender, FormClosedEventArgs e)
        {
            frm.EnableMenuStrip = true;
        }

        private void InitializeComponent()
        {
            lstCategory = new ListBox { Name = "lstCategory", Location = new Point(20, 20), Size = new Size(220, 250) };
            lstCategory.SelectedIndexChanged += new EventHandler(lstCategory_SelectedIndexChanged);
            txtCategoryName = new TextBox { Name = "txtCategoryName", Location = new Point(260, 20), Width = 200 };
            btnAdd = new Button { Name = "btnAdd", Text = "Add", Location = new Point(260, 65), Size = new Size(120, 40) };
            btnAdd.Click += new EventHandler(btnAdd_Click);
            btnEdit = new Button { Name = "btnEdit", Text = "Rename", Location = new Point(260, 115), Size = new Size(120, 40) };
            btnEdit.Click += new EventHandler(btnEdit_Click);
            btnDelete = new Button { Name = "btnDelete", Text = "Delete", Location = new Point(260, 165), Size = new Size(120, 40), Image = Properties.Resources.bin, TextImageRelation = TextImageRelation.ImageBeforeText };
            btnDelete.Click += new EventHandler(btnDelete_Click);
            Controls.AddRange(new Control[] { lstCategory, txtCategoryName, btnAdd, btnEdit, btnDelete });
            Font = new Font("Segoe UI", 12F);
            ClientSize = new Size(480, 290);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            Text = "Edit Category";
            FormClosed += new FormClosedEventHandler(FrmCategory_FormClosed);
        }

        ListBox lstCategory;
        TextBox txtCategoryName;
        Button btnAdd;
        Button btnEdit;
        Button btnDelete;
    }
}
