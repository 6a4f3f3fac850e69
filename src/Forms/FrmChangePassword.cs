using System;
using System.Data.OleDb;
using System.Drawing;
using System.Windows.Forms;

namespace Project3.Forms
{
    /// <summary>
    /// Changes the logged-in user's password once the old one is typed right.
    /// </summary>
    public class FrmChangePassword : Form
    {
        FrmMainBoard frm;
        OleDbCommand cmd;

        public FrmChangePassword(FrmMainBoard frm)
        {
            this.frm = frm;
            InitializeComponent();
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            try
            {
                if (txtNewPassword.Text == "")
                {
                    MessageBox.Show(General.Language == "ar-JO" ? "الرجاء ادخال كلمة المرور الجديدة" : "Please enter the new password");
                    return;
                }
                cmd = new OleDbCommand("Select Count(*) From UsersTable Where UserName=? And [Password]=?", General.conn);
                cmd.Parameters.AddWithValue("@UserName", General.UsernName);
                cmd.Parameters.AddWithValue("@Password", txtOldPassword.Text);
                General.conn.Open();
                int found = Convert.ToInt32(cmd.ExecuteScalar());
                General.conn.Close();
                if (found == 0)
                {
                    MessageBox.Show(General.Language == "ar-JO" ? "كلمة المرور القديمة غير صحيحة" : "The old password is wrong");
                    return;
                }

                cmd = new OleDbCommand("Update UsersTable Set [Password]=? Where UserName=?", General.conn);
                cmd.Parameters.AddWithValue("@Password", txtNewPassword.Text);
                cmd.Parameters.AddWithValue("@UserName", General.UsernName);
                General.conn.Open();
                cmd.ExecuteNonQuery();
                General.conn.Close();
                MessageBox.Show(General.Language == "ar-JO" ? "تم تغيير كلمة المرور" : "The password was changed");
                Close();
            }
            catch (Exception ex)
            {
                General.conn.Close();
                MessageBox.Show(ex.Message);
            }
        }

        private void FrmChangePassword_FormClosed(object sender, FormClosedEventArgs e)
        {
            frm.EnableMenuStrip = true;
        }

        private void InitializeComponent()
        {
            txtOldPassword = new TextBox { Name = "txtOldPassword", Location = new Point(190, 20), Width = 200, UseSystemPasswordChar = true };
            txtNewPassword = new TextBox { Name = "txtNewPassword", Location = new Point(190, 60), Width = 200, UseSystemPasswordChar = true };
            btnSave = new Button { Name = "btnSave", Text = "Save", Location = new Point(190, 105), Size = new Size(120, 40), Image = Properties.Resources.locked, TextImageRelation = TextImageRelation.ImageBeforeText };
            btnSave.Click += new EventHandler(btnSave_Click);
            Controls.AddRange(new Control[] {
                new Label { Text = "Old Password", Location = new Point(20, 23), AutoSize = true },
                new Label { Text = "New Password", Location = new Point(20, 63), AutoSize = true },
                txtOldPassword, txtNewPassword, btnSave });
            AcceptButton = btnSave;
            Font = new Font("Segoe UI", 12F);
            ClientSize = new Size(420, 165);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            Text = "Change Password";
            FormClosed += new FormClosedEventHandler(FrmChangePassword_FormClosed);
        }

        TextBox txtOldPassword;
        TextBox txtNewPassword;
        Button btnSave;
    }
}
