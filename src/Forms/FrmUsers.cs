/*
 * The add button's handler checks the fields, looks the name up, then makes two inserts through
 * the shared connection, opening and closing it around each command. The checks come before any
 * write, so an empty field or a taken name changes nothing. Closing the form re-enables the
 * board's menu through a named FormClosed handler.
 */
using System;
using System.Data.OleDb;
using System.Drawing;
using System.Windows.Forms;

namespace Project3.Forms
{
    /// <summary>
    /// Adds a user with a role. Every user also gets a CasherTable row, since the close-cash
    /// slip reads the cashier's own row; it starts with the cashbox closed and no cash.
    /// </summary>
    public class FrmUsers : Form
    {
        FrmMainBoard frm;
        OleDbCommand cmd;

        public FrmUsers(FrmMainBoard frm)
        {
            this.frm = frm;
            InitializeComponent();
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            try
            {
                // A name typed with spaces around it is checked and stored without them; the
                // password is taken as typed.
                string userName = txtUserName.Text.Trim();
                if (userName == "" || txtPassword.Text == "" || cmbAuthorization.Text == "")
                {
                    MessageBox.Show(General.Language == "ar-JO" ? "الرجاء تعبئة جميع الحقول" : "Please fill in all the fields");
                    return;
                }
                cmd = new OleDbCommand("Select Count(*) From UsersTable Where UserName=?", General.conn);
                cmd.Parameters.AddWithValue("@UserName", userName);
                General.conn.Open();
                int found = Convert.ToInt32(cmd.ExecuteScalar());
                General.conn.Close();
                if (found > 0)
                {
                    MessageBox.Show(General.Language == "ar-JO" ? "اسم المستخدم موجود مسبقا" : "This user name already exists");
                    return;
                }

                // Password and Authorization are bracketed so Access SQL reads them as column
                // names.
                cmd = new OleDbCommand("Insert Into UsersTable (UserName, [Password], [Authorization]) Values (?,?,?)", General.conn);
                cmd.Parameters.AddWithValue("@UserName", userName);
                cmd.Parameters.AddWithValue("@Password", txtPassword.Text);
                cmd.Parameters.AddWithValue("@Authorization", cmbAuthorization.Text);
                General.conn.Open();
                cmd.ExecuteNonQuery();
                General.conn.Close();

                cmd = new OleDbCommand("Insert Into CasherTable (UserName, Background, CashState, CasherDate) Values (?,?,?,?)", General.conn);
                cmd.Parameters.AddWithValue("@UserName", userName);
                cmd.Parameters.AddWithValue("@Background", 0);
                cmd.Parameters.AddWithValue("@CashState", false);
                cmd.Parameters.Add("@CasherDate", OleDbType.Date).Value = DateTime.Now;
                General.conn.Open();
                cmd.ExecuteNonQuery();
                General.conn.Close();

                // The role choice is kept, so several users of one role can be added one after
                // another.
                txtUserName.Text = "";
                txtPassword.Text = "";
                MessageBox.Show(General.Language == "ar-JO" ? "تمت اضافة المستخدم" : "The user was added");
            }
            catch (Exception ex)
            {
                // Closing here covers a failure between an Open and its Close, so the next Open
                // does not find the connection already open.
                General.conn.Close();
                MessageBox.Show(ex.Message);
            }
        }

        private void FrmUsers_FormClosed(object sender, FormClosedEventArgs e)
        {
            frm.EnableMenuStrip = true;
        }

        /// <summary>
        /// The role list offers User, Admin and Owner with User selected first, and AcceptButton
        /// lets Enter add the user.
        /// </summary>
        private void InitializeComponent()
        {
            txtUserName = new TextBox { Name = "txtUserName", Location = new Point(170, 20), Width = 220 };
            txtPassword = new TextBox { Name = "txtPassword", Location = new Point(170, 60), Width = 220, UseSystemPasswordChar = true };
            cmbAuthorization = new ComboBox { Name = "cmbAuthorization", Location = new Point(170, 100), Width = 220, DropDownStyle = ComboBoxStyle.DropDownList };
            cmbAuthorization.Items.AddRange(new object[] { "User", "Admin", "Owner" });
            cmbAuthorization.SelectedIndex = 0;
            btnAdd = new Button { Name = "btnAdd", Text = "Add", Location = new Point(170, 145), Size = new Size(120, 40), Image = Properties.Resources.add_contact__1_, TextImageRelation = TextImageRelation.ImageBeforeText };
            btnAdd.Click += new EventHandler(btnAdd_Click);
            Controls.AddRange(new Control[] {
                new Label { Text = "User Name", Location = new Point(20, 23), AutoSize = true },
                new Label { Text = "Password", Location = new Point(20, 63), AutoSize = true },
                new Label { Text = "Authorization", Location = new Point(20, 103), AutoSize = true },
                txtUserName, txtPassword, cmbAuthorization, btnAdd });
            AcceptButton = btnAdd;
            Font = new Font("Segoe UI", 12F);
            ClientSize = new Size(420, 205);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            Text = "Add User";
            FormClosed += new FormClosedEventHandler(FrmUsers_FormClosed);
        }

        TextBox txtUserName;
        TextBox txtPassword;
        ComboBox cmbAuthorization;
        Button btnAdd;
    }
}
