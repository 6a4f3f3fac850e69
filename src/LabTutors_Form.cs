/*
 * Loads the tutors-and-lab section of the REST resources at construction and shows its title and
 * description. It keeps the section's schedule link for the fixed link label. Clicking the label
 * opens that link only when it parses as an absolute http or https URI.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using RESTfulLib;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System.Diagnostics;

namespace Project3
{
    public class LabTutors_Form : Form
    {
        RestUtil myRestUtil = new RestUtil(@"http://department.example/api");
        private TutorsAndLabInformation labInfo;
        private string labHref;

        private IContainer components = null;
        private Button button1;
        private Label lbl_title;
        private FlowLayoutPanel flowLayoutPanel1;
        private Label lbl_descript;
        private LinkLabel lbl_link;


        public LabTutors_Form()
        {
            InitializeComponent();
            // Runs after InitializeComponent because it writes into labels created there.
            Populate();
        }

        private void Populate()
        {
            string JContents = myRestUtil.GETJson("/resources/");
            Resources rsc = JToken.Parse(JContents).ToObject<Resources>();
            labInfo = rsc.tutorsAndLabInformation;
            lbl_title.Text = labInfo.title;
            lbl_descript.Text = labInfo.description;

            // Stored rather than attached to the LinkLabel; the click handler reads it on each
            // click.
            labHref = labInfo.tutoringLabHoursLink;
        }

        private void button1_Click(object sender, EventArgs e)
        {
            // Only hides the window, leaving the loaded data in place.
            this.Visible = false;
        }

        private void lbl_link_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            Uri labUri;
            // A null, relative or non-web href fails this check and the click does nothing;
            // TryCreate returns false instead of throwing.
            if (Uri.TryCreate(labHref, UriKind.Absolute, out labUri)
                && (labUri.Scheme == Uri.UriSchemeHttp || labUri.Scheme == Uri.UriSchemeHttps))
            {
                Process.Start(labUri.AbsoluteUri);
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.button1 = new Button();
            this.lbl_title = new Label();
            this.flowLayoutPanel1 = new FlowLayoutPanel();
            this.lbl_descript = new Label();
            this.lbl_link = new LinkLabel();
            this.flowLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // button1
            // 
            this.button1.BackColor = Color.FromArgb(49, 110, 146);
            this.button1.Cursor = Cursors.Hand;
            this.button1.FlatStyle = FlatStyle.Flat;
            this.button1.Font = new Font("Microsoft Sans Serif", 15.75F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.button1.ForeColor = Color.White;
            this.button1.Location = new Point(623, -3);
            this.button1.Name = "button1";
            this.button1.Size = new Size(34, 35);
            this.button1.TabIndex = 22;
            this.button1.Text = "X";
            this.button1.UseVisualStyleBackColor = false;
            this.button1.Click += new EventHandler(this.button1_Click);
            // 
            // lbl_title
            // 
            this.lbl_title.AutoSize = true;
            this.lbl_title.Font = new Font("Constantia", 18F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.lbl_title.ForeColor = Color.White;
            this.lbl_title.Location = new Point(12, 9);
            this.lbl_title.MinimumSize = new Size(633, 0);
            this.lbl_title.Name = "lbl_title";
            this.lbl_title.Size = new Size(633, 29);
            this.lbl_title.TabIndex = 23;
            this.lbl_title.Text = "Title";
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.BackColor = Color.FromArgb(244, 230, 201);
            this.flowLayoutPanel1.Controls.Add(this.lbl_descript);
            this.flowLayoutPanel1.Controls.Add(this.lbl_link);
            this.flowLayoutPanel1.FlowDirection = FlowDirection.TopDown;
            this.flowLayoutPanel1.Location = new Point(12, 38);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new Size(633, 157);
            this.flowLayoutPanel1.TabIndex = 24;
            // 
            // lbl_descript
            // 
            this.lbl_descript.AutoSize = true;
            this.lbl_descript.Font = new Font("Segoe UI", 12F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.lbl_descript.Location = new Point(3, 10);
            this.lbl_descript.Margin = new Padding(3, 10, 3, 0);
            this.lbl_descript.Name = "lbl_descript";
            this.lbl_descript.Size = new Size(89, 21);
            this.lbl_descript.TabIndex = 0;
            this.lbl_descript.Text = "Description";
            // 
            // lbl_link
            // 
            this.lbl_link.AutoSize = true;
            this.lbl_link.Font = new Font("Segoe UI", 12F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.lbl_link.LinkColor = Color.FromArgb(49, 110, 146);
            this.lbl_link.Location = new Point(3, 41);
            this.lbl_link.Margin = new Padding(3, 10, 3, 0);
            this.lbl_link.Name = "lbl_link";
            this.lbl_link.Size = new Size(199, 21);
            this.lbl_link.TabIndex = 1;
            this.lbl_link.TabStop = true;
            this.lbl_link.Text = "Lab Hours and TA Schedule";
            this.lbl_link.LinkClicked += new LinkLabelLinkClickedEventHandler(this.lbl_link_LinkClicked);
            // 
            // LabTutors_Form
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = Color.FromArgb(49, 110, 146);
            this.ClientSize = new Size(657, 207);
            this.Controls.Add(this.button1);
            this.Controls.Add(this.flowLayoutPanel1);
            this.Controls.Add(this.lbl_title);
            this.FormBorderStyle = FormBorderStyle.None;
            this.Name = "LabTutors_Form";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "LabTutors";
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
