/*
 * Fetches the resource listing from the REST API at construction. It fills a top-down panel with a
 * bold header and one clickable link per graduate form, then a second header and one link per
 * undergraduate form. Each link carries its form's href as link data. Clicking a link prepends the
 * site root to that href and hands the URL to the shell to open. The close button only hides the
 * window.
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
    public class Forms_Form : Form
    {
        /// <summary>
        /// Base address for API requests; Populate passes only the relative resource path.
        /// </summary>
        RestUtil myRestUtil = new RestUtil(@"http://department.example/api");
        /// <summary>
        /// Form lists from the Populate call; kept on the instance but read only inside Populate.
        /// </summary>
        private Forms forms;

        private IContainer components = null;
        private Button button1;
        private Label lbl_title;
        private FlowLayoutPanel formLink_layout;

        public Forms_Form()
        {
            InitializeComponent();
            // Must run after InitializeComponent, since Populate adds controls to formLink_layout,
            // which is null until then.
            Populate();
        }

        private void Populate()
        {
            string JContents = myRestUtil.GETJson("/resources/");
            // A malformed response body makes JToken.Parse throw, and that exception leaves the
            // constructor.
            Resources rsc = JToken.Parse(JContents).ToObject<Resources>();
            forms = rsc.forms;


            Label graduateHeader = new Label();
            graduateHeader.Text = "Graduate Forms";
            graduateHeader.Font = new Font("Segoe UI", 12, FontStyle.Bold);
            graduateHeader.MaximumSize = new Size(500, 0);
            graduateHeader.AutoSize = true;
            formLink_layout.Controls.Add(graduateHeader);

            foreach (GraduateForm form in forms.graduateForms)
            {
                LinkLabel formLink = new LinkLabel();
                formLink.AutoSize = true;
                string formName = form.formName;
                formLink.Text = formName;
                // For these four names the href loses its last character, e.g. a 10-character href
                // keeps its first 9. The shortened value is written back to the form object, and
                // the href must be non-empty or Substring throws.
                if (formName.Equals("Proposal Approval") || formName.Equals("Defense Announcement") || formName.Equals("Title Page") || formName.Equals("Final Approval"))
                {
                    form.href = form.href.Substring(0, form.href.Length - 1);
                }
                // The link region spans the whole text, so a click anywhere on the label raises
                // LinkClicked with the href as LinkData.
                formLink.Links.Add(0, form.formName.Length, form.href);
                formLink.Font = new Font("Segoe UI", 12);
                formLink.LinkColor = Color.FromArgb(49, 110, 146);
                formLink.LinkClicked += form_link_LinkClicked;

                formLink_layout.Controls.Add(formLink);

            }
            graduateHeader = new Label();
            // The variable is reused for the second header; the leading newlines add blank lines
            // above it.
            graduateHeader.Text = "\n\nUndergraduate Forms";
            graduateHeader.MaximumSize = new Size(500, 0);
            graduateHeader.AutoSize = true;
            graduateHeader.Font = new Font("Segoe UI", 12, FontStyle.Bold);

            formLink_layout.Controls.Add(graduateHeader);
            foreach (UndergraduateForm form in forms.undergraduateForms)
            {
                LinkLabel formLink = new LinkLabel();
                formLink.AutoSize = true;
                formLink.Text = form.formName;
                formLink.Links.Add(0, form.formName.Length, form.href);
                formLink.Font = new Font("Segoe UI", 12);
                formLink.LinkColor = Color.FromArgb(49, 110, 146);
                formLink.LinkClicked += form_link_LinkClicked;
                formLink_layout.Controls.Add(formLink);

            }

        }

        private void button1_Click(object sender, EventArgs e)
        {
            // Hides rather than closes, so the instance and its loaded links stay alive.
            this.Visible = false;
        }

        private void form_link_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // LinkData is the relative href stored in Populate, joined directly to the site root
            // with no separator added.
            Process.Start(@"http://department.example/" + e.Link.LinkData);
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
            this.formLink_layout = new FlowLayoutPanel();
            this.SuspendLayout();
            // 
            // button1
            // 
            this.button1.BackColor = Color.FromArgb(228, 174, 159);
            this.button1.Cursor = Cursors.Hand;
            this.button1.FlatStyle = FlatStyle.Flat;
            this.button1.Font = new Font("Microsoft Sans Serif", 15.75F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.button1.ForeColor = Color.White;
            this.button1.Location = new Point(250, -2);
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
            this.lbl_title.MinimumSize = new Size(250, 0);
            this.lbl_title.Name = "lbl_title";
            this.lbl_title.Size = new Size(250, 29);
            this.lbl_title.TabIndex = 23;
            this.lbl_title.Text = "Forms";
            // 
            // formLink_layout
            // 
            this.formLink_layout.AutoSize = true;
            this.formLink_layout.BackColor = Color.FromArgb(244, 230, 201);
            this.formLink_layout.FlowDirection = FlowDirection.TopDown;
            this.formLink_layout.Location = new Point(13, 37);
            this.formLink_layout.Name = "formLink_layout";
            this.formLink_layout.Size = new Size(259, 374);
            this.formLink_layout.TabIndex = 24;
            // 
            // Forms_Form
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = Color.FromArgb(228, 196, 179);
            this.ClientSize = new Size(284, 423);
            this.Controls.Add(this.button1);
            this.Controls.Add(this.formLink_layout);
            this.Controls.Add(this.lbl_title);
            this.FormBorderStyle = FormBorderStyle.None;
            this.Name = "Forms_Form";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Forms";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
