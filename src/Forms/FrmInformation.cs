using System;
using System.Drawing;
using System.Windows.Forms;

namespace Project3.Forms
{
    /// <summary>
    /// Shows the program's name and version and the support contact of the main board.
    /// </summary>
    public class FrmInformation : Form
    {
        FrmMainBoard frm;

        public FrmInformation(FrmMainBoard frm)
        {
            this.frm = frm;
            InitializeComponent();
        }

        private void FrmInformation_FormClosed(object sender, FormClosedEventArgs e)
        {
            frm.EnableMenuStrip = true;
        }

        private void InitializeComponent()
        {
            Controls.AddRange(new Control[] {
                new Label { Name = "lblName", Text = Application.ProductName, Location = new Point(20, 20), AutoSize = true, Font = new Font("Segoe UI", 16F, FontStyle.Bold) },
                new Label { Name = "lblVersion", Text = "Version " + typeof(FrmInformation).Assembly.GetName().Version, Location = new Point(20, 65), AutoSize = true },
                new Label { Name = "lblSupport", Text = "Support Contact 0700000000", Location = new Point(20, 100), Size = new Size(260, 30), Image = Properties.Resources.whatsapp, ImageAlign = ContentAlignment.MiddleLeft, TextAlign = ContentAlignment.MiddleRight } });
            Font = new Font("Segoe UI", 12F);
            ClientSize = new Size(360, 150);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            Text = "Information";
            FormClosed += new FormClosedEventHandler(FrmInformation_FormClosed);
        }
    }
}
