using System;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;

namespace Project3.Forms
{
    /// <summary>
    /// Copies the database beside the executable (the file the daily copy also takes) to a
    /// picked file, or a picked file back over it.
    /// </summary>
    public class FrmBackupAndRestore : Form
    {
        FrmMainBoard frm;
        string dbPath = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "Project2.accdb");

        public FrmBackupAndRestore(FrmMainBoard frm)
        {
            this.frm = frm;
            InitializeComponent();
        }

        private void btnBackup_Click(object sender, EventArgs e)
        {
            SaveFileDialog dialog = new SaveFileDialog();
            dialog.FileName = "Project2.accdb";
            dialog.Filter = "Database (*.accdb)|*.accdb";
            if (dialog.ShowDialog() == DialogResult.OK)
                Backup(dialog.FileName);
        }

        private void btnRestore_Click(object sender, EventArgs e)
        {
            OpenFileDialog dialog = new OpenFileDialog();
            dialog.Filter = "Database (*.accdb)|*.accdb";
            if (dialog.ShowDialog() == DialogResult.OK)
                Restore(dialog.FileName);
        }

        public void Backup(string fileName)
        {
            Copy(dbPath, fileName, General.Language == "ar-JO" ? "تم حفظ النسخة الاحتياطية" : "The backup was saved");
        }

        /// <summary>
        /// The shared connection is closed first, so the copy replaces a file nobody holds open.
        /// </summary>
        public void Restore(string fileName)
        {
            Copy(fileName, dbPath, General.Language == "ar-JO" ? "تمت استعادة قاعدة البيانات" : "The database was restored");
        }

        private void Copy(string from, string to, string doneMsg)
        {
            try
            {
                General.conn.Close();
                // Mono empties a file copied over itself, and the dialogs open beside the database.
                if (Path.GetFullPath(from) != Path.GetFullPath(to))
                    File.Copy(from, to, true);
                MessageBox.Show(doneMsg);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        private void FrmBackupAndRestore_FormClosed(object sender, FormClosedEventArgs e)
        {
            frm.EnableMenuStrip = true;
        }

        private void InitializeComponent()
        {
            btnBackup = new Button { Name = "btnBackup", Text = "Backup", Location = new Point(20, 20), Size = new Size(160, 50), Image = Properties.Resources.backup, TextImageRelation = TextImageRelation.ImageBeforeText };
            btnBackup.Click += new EventHandler(btnBackup_Click);
            btnRestore = new Button { Name = "btnRestore", Text = "Restore", Location = new Point(200, 20), Size = new Size(160, 50) };
            btnRestore.Click += new EventHandler(btnRestore_Click);
            Controls.AddRange(new Control[] { btnBackup, btnRestore });
            Font = new Font("Segoe UI", 12F);
            ClientSize = new Size(380, 90);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            Text = "Backup And Restore";
            FormClosed += new FormClosedEventHandler(FrmBackupAndRestore_FormClosed);
        }

        Button btnBackup;
        Button btnRestore;
    }
}
