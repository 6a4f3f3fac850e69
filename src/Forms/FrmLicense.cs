using System;
using System.Drawing;
using System.Windows.Forms;

namespace Project3.Forms
{
    /// <summary>
    /// Opened by the board when the stored licence is not this board's serial: this copy is bound
    /// to another machine, and the only way on is to close the program.
    /// </summary>
    public class FrmLicense : Form
    {
        public FrmLicense(FrmMainBoard frm)
        {
            InitializeComponent();
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            Application.Exit();
        }

        private void InitializeComponent()
        {
            bool arabic = General.Language == "ar-JO";
            lblMessage = new Label { Name = "lblMessage", Text = arabic ? "هذه النسخة مرتبطة بجهاز آخر ولا تعمل على هذا الجهاز" : "This copy is bound to another machine and does not run on this one.", Location = new Point(20, 20), Size = new Size(360, 50) };
            btnClose = new Button { Name = "btnClose", Text = arabic ? "اغلاق" : "Close", Location = new Point(150, 80), Size = new Size(100, 32) };
            btnClose.Click += new EventHandler(btnClose_Click);
            Controls.AddRange(new Control[] { lblMessage, btnClose });
            RightToLeft = arabic ? RightToLeft.Yes : RightToLeft.No;
            ClientSize = new Size(400, 130);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            ControlBox = false;
            StartPosition = FormStartPosition.CenterScreen;
            Text = arabic ? "الترخيص" : "License";
        }

        Label lblMessage;
        Button btnClose;
    }
}
