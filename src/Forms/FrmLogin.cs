/*
 * A fixed dialog with no control box whose labels, button and layout direction follow
 * General.Language: ar-JO gives Arabic text laid out right to left, and anything else gives
 * English. Enter presses the login button through AcceptButton. The button's handler queries the
 * shared connection and, on a match, sets General.UsernName before it tells the board.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.Windows.Forms;

namespace Project3.Forms
{
    /// <summary>
    /// Checks the user name and password against UsersTable. On success it hands the user's role
    /// to the board, writes the logout text the way the board's language handlers write it and
    /// re-enables the board's menu. A wrong or empty entry shows a message and the form stays.
    /// </summary>
    public class FrmLogin : Form
    {
        FrmMainBoard frm;
        OleDbDataAdapter daLogin;
        DataTable dtLogin = new DataTable();

        public FrmLogin(FrmMainBoard frm)
        {
            this.frm = frm;
            InitializeComponent();
        }

        private void btnLogin_Click(object sender, EventArgs e)
        {
            try
            {
                // Fill adds to what the table already holds, so the reused table is emptied first
                // and the row count reflects this query alone.
                dtLogin.Clear();
                daLogin = new OleDbDataAdapter("Select [Authorization] From UsersTable Where UserName=? And [Password]=?", General.conn);
                // OLE DB binds ? markers by position, not by name, so the user name must be added
                // before the password.
                daLogin.SelectCommand.Parameters.AddWithValue("@UserName", txtUserName.Text);
                daLogin.SelectCommand.Parameters.AddWithValue("@Password", txtPassword.Text);
                daLogin.Fill(dtLogin);
                if (dtLogin.Rows.Count == 0)
                {
                    MessageBox.Show(General.Language == "ar-JO" ? "اسم المستخدم او كلمة المرور غير صحيحة" : "Wrong user name or password");
                    return;
                }
                General.UsernName = txtUserName.Text;
                // Row 0, column 0 is the Authorization value as text; if more than one row
                // matched, only the first is used.
                frm.Authorization(dtLogin.Rows[0][0].ToString());
                if (General.Language == "ar-JO")
                    frm.Username = "(" + General.UsernName + ")تسجيل خروج";
                else
                    frm.Username = "Logout" + " (" + General.UsernName + ")";
                frm.EnableMenuStrip = true;
                Close();
            }
            catch (Exception ex)
            {
                // A failure, such as the connection not opening inside Fill, shows its message and
                // leaves the form open.
                MessageBox.Show(ex.Message);
            }
        }

        private void InitializeComponent()
        {
            bool arabic = General.Language == "ar-JO";
            lblUserName = new Label { Text = arabic ? "اسم المستخدم" : "User Name", Location = new Point(20, 23), AutoSize = true };
            lblPassword = new Label { Text = arabic ? "كلمة المرور" : "Password", Location = new Point(20, 63), AutoSize = true };
            txtUserName = new TextBox { Name = "txtUserName", Location = new Point(140, 20), Width = 200 };
            txtPassword = new TextBox { Name = "txtPassword", Location = new Point(140, 60), Width = 200, UseSystemPasswordChar = true };
            btnLogin = new Button { Name = "btnLogin", Text = arabic ? "دخول" : "Login", Location = new Point(140, 100), Size = new Size(100, 32) };
            btnLogin.Click += new EventHandler(btnLogin_Click);
            AcceptButton = btnLogin;
            Controls.AddRange(new Control[] { lblUserName, lblPassword, txtUserName, txtPassword, btnLogin });
            RightToLeft = arabic ? RightToLeft.Yes : RightToLeft.No;
            ClientSize = new Size(370, 150);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            ControlBox = false;
            StartPosition = FormStartPosition.CenterScreen;
            Text = arabic ? "تسجيل الدخول" : "Login";
        }

        Label lblUserName;
        Label lblPassword;
        TextBox txtUserName;
        TextBox txtPassword;
        Button btnLogin;
    }
}
