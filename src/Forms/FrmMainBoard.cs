/*
 * Runs the main window of the app: an MDI container whose menu opens every other form. The
 * constructor applies the saved UI language, binds the app to this machine through the motherboard
 * serial kept in licenseTable, and then shows either FrmLicense or FrmLogin with the menu
 * disabled. Login code turns the menu back on through EnableMenuStrip, fills the menu label
 * through Username, and picks visible items through Authorization. Closing the cashbox prints a
 * shift report whose PrintPage handler reads CasherTable and writes a movements row; only after
 * that is the user's cash state reset. All database work goes through the shared General.conn,
 * which each command opens just before executing and closes right after.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Management;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;

namespace Project3.Forms
{
    public partial class FrmMainBoard : Form
    {
        /// <summary>
        /// Commands are rebuilt on each use: cmd resets the cashbox, cmdlicense stores the serial
        /// and cmdCashierMovmentStatment inserts the shift summary.
        /// </summary>
        OleDbCommand cmd, cmdlicense, cmdCashierMovmentStatment;

        public FrmMainBoard()
        {
            // Set before InitializeComponent so that localized designer resources load for the
            // saved language; the language items rely on a restart to reach this point again.
            Thread.CurrentThread.CurrentUICulture= new System.Globalization.CultureInfo(Properties.Settings.Default.Language);
            InitializeComponent();
            // Must follow InitializeComponent, because the MdiClient it recolors exists only once
            // IsMdiContainer is true.
            ChangeBackColor();
            try
            {
               

                // Stays empty if WMI returns no board; with several results, the last board's
                // serial wins.
                string serialnum = "";
                ManagementObjectSearcher searcher = new ManagementObjectSearcher("Select * From Win32_BaseBoard");
                foreach (ManagementObject currentObject in searcher.Get())
                {
                    serialnum = currentObject["SerialNumber"].ToString();
                }


                // The license is read from row 0 only; an empty table makes the Rows[0] indexer
                // throw, and the catch closes the form.
                dalicense = new OleDbDataAdapter("Select license From licenseTable", General.conn);
                dalicense.Fill(dtlicense);

                // A stored "0" means no machine is bound yet: every row of licenseTable gets this
                // serial (the UPDATE has no WHERE), so later starts on this board go straight to
                // login.
                if(dtlicense.Rows[0][0].ToString()=="0")
                {
                    // OleDb binds "?" placeholders by position; the "@license" name is ignored.
                    cmdlicense = new OleDbCommand("Update licenseTable Set license =?", General.conn);
                    cmdlicense.Parameters.AddWithValue("@license", serialnum);
                    General.conn.Open();
                    cmdlicense.ExecuteNonQuery();
                    General.conn.Close();
                }
                else if (dtlicense.Rows[0][0].ToString() != serialnum)
                {
                    FrmLicense frm = new FrmLicense(this);
                    frm.MdiParent = this;
                    menuStrip.Enabled = false;
                    frm.Show();
                    return;
                }

                FrmLogin frm1 = new FrmLogin(this);
                frm1.MdiParent = this;
                // The menu stays disabled until a child form enables it through EnableMenuStrip,
                // so nothing is usable before login.
                menuStrip.Enabled = false;
                frm1.Show();
            }
            catch (Exception ex)
            {
                // Any failure in WMI, the license read or the update shows its message and closes
                // the main form.
                MessageBox.Show(ex.Message);
                Close();
            }
        }

        #region Properties
        /// <summary>
        /// Lets child forms, which receive this instance in their constructors, re-enable the menu
        /// when they finish.
        /// </summary>
        public bool EnableMenuStrip
        {
            get { return menuStrip.Enabled; }
            set { menuStrip.Enabled = value; }
        }

        /// <summary>
        /// The logged-in name is kept only as the Logout item's text; the getter returns whatever
        /// label is shown, including the "Logout" prefix if set that way.
        /// </summary>
        public string Username
        {
            get { return LogouttoolStripMenuItem7.Text; }
            set { LogouttoolStripMenuItem7.Text = value; }
        }
        /// <summary>
        /// Only "User", "Admin" and "Owner" change anything; any other string leaves the menu
        /// untouched. Each branch sets only the items it lists, so items it omits keep their
        /// designer default or the state left by an earlier call.
        /// </summary>
        public void Authorization(string Auth)
        {
            if (Auth == "User")
            {
                AttachmenttoolStripMenuItem5.Visible = false;
                AddPrintertoolStripMenuItem6.Visible = false;
                backupAndRestoreToolStripMenuItem.Visible = false;
                AddUsertoolStripMenuItem9.Visible = false;
                DeletedBillHistorytoolStripMenuItem16.Visible = false;
                StatementMenutoolStripMenuItem18.Visible = false;
                categoryToolStripMenuItem.Visible = false;
            }
            // Admin shows the items that the designer hides by default: attachments, printers,
            // backup, add user, deleted bill history, statements and category.
            if (Auth == "Admin")
            {
                AttachmenttoolStripMenuItem5.Visible = true;
                AddPrintertoolStripMenuItem6.Visible = true;
                backupAndRestoreToolStripMenuItem.Visible = true;
                AddUsertoolStripMenuItem9.Visible = true;
                DeletedBillHistorytoolStripMenuItem16.Visible = true;
                StatementMenutoolStripMenuItem18.Visible = true;
                categoryToolStripMenuItem.Visible = true;

            }
            // Owner hides the System, Expenses and Sales top menus, statements, category and
            // change password, leaving user management and information.
            if (Auth == "Owner")
            {
                toolStripMenuItem1.Visible = false;
                AddUsertoolStripMenuItem9.Visible = true;
                toolStripMenuItem11.Visible = false;
                toolStripMenuItem13.Visible = false;
                StatementMenutoolStripMenuItem18.Visible = false;
                categoryToolStripMenuItem.Visible = false;
                ChangePasswordtoolStripMenuItem10.Visible = false;
            }
        }
        #endregion

        #region ClickEvents
        /// <summary>
        /// Picking the current language does nothing. Otherwise the choice is saved to settings and
        /// General.Language, the controls are rebuilt and the app restarts, so the constructor
        /// reapplies the culture on the next launch.
        /// </summary>
        private void EnglishtoolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (Properties.Settings.Default.Language == "en-US")
            {

            }
            else
            {
                Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo("en-US");
                Properties.Settings.Default.Language = "en-US";
                General.Language = "en-US";
                Properties.Settings.Default.Save();
                // Controls.Clear removes the old menu before InitializeComponent adds a fresh one
                // in the new culture.
                Controls.Clear();
                InitializeComponent();
                ChangeBackColor();
                LogouttoolStripMenuItem7.Text = "Logout" + " (" + General.UsernName + ")";
                Application.Restart();
            }
        }

        /// <summary>
        /// Same flow as the English item, with the "ar-JO" culture and an Arabic Logout label.
        /// </summary>
        private void ArabictoolStripMenuItem4_Click(object sender, EventArgs e)
        {
            if (Properties.Settings.Default.Language == "ar-JO")
            {

            }
            else
            {
                Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo("ar-JO");
                Properties.Settings.Default.Language = "ar-JO";
                General.Language = "ar-JO";
                Properties.Settings.Default.Save();
                Controls.Clear();
                InitializeComponent();
                ChangeBackColor();
                LogouttoolStripMenuItem7.Text = "(" + General.UsernName + ")تسجيل خروج";
                Application.Restart();
            }
        }
        /// <summary>
        /// Logging out opens FrmLogin over the board with the menu disabled; the next login sets
        /// the menu state again.
        /// </summary>
        private void LogouttoolStripMenuItem7_Click(object sender, EventArgs e)
        {
            FrmLogin frm = new FrmLogin(this);
            frm.MdiParent = this;
            menuStrip.Enabled = false;
            frm.Show();
        }
        /// <summary>
        /// Every MDI child opened from the menu follows this pattern: pass this form, attach as
        /// child, disable the menu, show modelessly.
        /// </summary>
        private void addItemToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FrmAddItem frm = new FrmAddItem(this);
            frm.MdiParent = this;
            menuStrip.Enabled = false;
            frm.Show();
        }
        /// <summary>
        /// The sale screen is modal and not an MDI child, so ShowDialog blocks here until it
        /// closes; the menu is still disabled first.
        /// </summary>
        private void SaleScreentoolStripMenuItem14_Click(object sender, EventArgs e)
        {
            FrmSales frm = new FrmSales(this);
            menuStrip.Enabled = false;
            frm.ShowDialog();
        }
        private void AddExpensetoolStripMenuItem12_Click(object sender, EventArgs e)
        {
            FrmExensesItem frm = new FrmExensesItem(this);
            frm.MdiParent = this;
            menuStrip.Enabled = false;
            frm.Show();

        }
        private void AddUsertoolStripMenuItem9_Click(object sender, EventArgs e)
        {
            FrmUsers frm = new FrmUsers(this);
            frm.MdiParent = this;
            menuStrip.Enabled = false;
            frm.Show();
        }

        /// <summary>
        /// Prompt text follows General.Language; for any other value the prompt is an empty string.
        /// </summary>
        private void CloseCashboxtoolStripMenuItem17_Click(object sender, EventArgs e)
        {
            try
            {
                string closCash = "";
                if (General.Language == "ar-JO")
                {
                    closCash = "هل تريد اغلاق الصندوق ؟؟؟";
                }
                if (General.Language == "en-US")
                {
                    closCash = "Close The Cash ???";
                }
                // On Yes the order matters: printing runs printDocumentCloseCash_PrintPage, which
                // reads this user's Background and CasherDate to build the report, so the reset
                // below must come after it.
                if (MessageBox.Show(closCash, "", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes)
                {
                    printPreviewDialogClsoeCash.Document = printDocumentCloseCash;
                    printPreviewDialogClsoeCash.Size = new System.Drawing.Size(800, 600);
                    printPreviewDialogClsoeCash.PrintPreviewControl.Zoom = 1.5;
                    printPreviewDialogClsoeCash.FindForm().StartPosition = FormStartPosition.CenterScreen;
                    // Print goes straight to the printer through the document; the preview dialog
                    // is configured but not shown. A failure in PrintPage is rethrown, lands in
                    // the catch here and skips the reset.
                    printPreviewDialogClsoeCash.Document.Print();
                    // Sets Background to 0, CashState to False and CasherDate to now for this
                    // user, so the next report counts from this close. false.ToString() puts the
                    // literal "False" into the SQL.
                    cmd = new OleDbCommand("Update CasherTable Set Background=" + 0.ToString() + ",  CashState=" + false.ToString() + ",CasherDate=? Where UserName =? ", General.conn);
                    cmd.Parameters.Add("@CasherDate", OleDbType.Date).Value = System.DateTime.Now;
                    cmd.Parameters.AddWithValue("@UserName", General.UsernName);
                    General.conn.Open();
                    cmd.ExecuteNonQuery();
                    General.conn.Close();

                    // FrmCash opens modally once the reset succeeds.
                    FrmCash frmCash = new FrmCash();
                    frmCash.ShowDialog();
                }

            }
            catch (Exception ex)
            {
                // Closes the shared connection in case the failure left it open, then shows the
                // error.
                General.conn.Close();
                MessageBox.Show(ex.Message);
            }

        }
        private void ChangePasswordtoolStripMenuItem10_Click(object sender, EventArgs e)
        {

            FrmChangePassword frm = new FrmChangePassword(this);
            frm.MdiParent = this;
            menuStrip.Enabled = false;
            frm.Show();
        }

        private void editCategoryToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FrmCategory frm = new FrmCategory(this);
            frm.MdiParent = this;
            menuStrip.Enabled = false;
            frm.Show();
        }

        private void DailySalesWithDeletetoolStripMenuItem15_Click(object sender, EventArgs e)
        {
            FrmDailyStatementAndDelete frm = new FrmDailyStatementAndDelete(this);
            frm.MdiParent = this;
            menuStrip.Enabled = false;
            frm.Show();

        }

        private void cashierMovementsStatementsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FrmCashierMovementsStatements frm = new FrmCashierMovementsStatements(this);
            frm.MdiParent = this;
            menuStrip.Enabled = false;
            frm.Show();
        }

        private void requestAndDeliveryToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FrmRequestAndDelivery frm = new FrmRequestAndDelivery(this);
            frm.MdiParent = this;
            menuStrip.Enabled = false;
            frm.Show();
        }

        private void requestAndDeliveryStatementToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FrmRequestAndDeliveryStatement frm = new FrmRequestAndDeliveryStatement(this);
            frm.MdiParent = this;
            menuStrip.Enabled = false;
            frm.Show();
        }

        private void DeletedBillHistorytoolStripMenuItem16_Click(object sender, EventArgs e)
        {
            FrmDeletedBillHistory frm = new FrmDeletedBillHistory(this);
            frm.MdiParent = this;
            menuStrip.Enabled = false;
            frm.Show();
        }

        private void informationToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FrmInformation frm = new FrmInformation(this);
            frm.MdiParent = this;
            menuStrip.Enabled = false;
            frm.Show();
        }

        private void backupAndRestoreToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FrmBackupAndRestore frm = new FrmBackupAndRestore(this);
            frm.MdiParent = this;
            menuStrip.Enabled = false;
            frm.Show();
        }

        /// <summary>
        /// The designer sets a 60000 ms interval, so this checks once a minute and copies the
        /// database only in the 18:45 minute. Any error is swallowed; finally clears the wait
        /// cursor and closes the shared connection either way.
        /// </summary>
        private void timer_Tick(object sender, EventArgs e)
        {
            try
            {
                Application.UseWaitCursor = true;
                if (DateTime.Now.Hour == 18 && DateTime.Now.Minute == 45)
                {
                    // Project2.accdb is expected beside the running assembly.
                    string dbPath = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "Project2.accdb");

                    string backupPath = "D:\\Project2.accdb";
                    // The old copy is removed first, and the copy overwrites too: under Mono
                    // File.Exists and File.Delete do not map this path (MONO_IOMAP), File.Copy does.
                    if (File.Exists(backupPath))
                    {
                        File.Delete(backupPath);
                    }
                    // Overwrites any copy at the fixed backup path on drive D.
                    File.Copy(dbPath, backupPath, true);
                }
                Application.UseWaitCursor = false;
            }
            catch (Exception)
            {
            }
            finally
            {
                Application.UseWaitCursor = false;
                General.conn.Close();
            }
        }

        private void StatementstoolStripMenuItem19_Click(object sender, EventArgs e)
        {
            FrmStatements frm = new FrmStatements(this);
            frm.MdiParent = this;
            menuStrip.Enabled = false;
            frm.Show();
        }

        private void StatemantDeletedBilltoolStripMenuItem20_Click(object sender, EventArgs e)
        {
            FrmStatemeteDeletedBill frm = new FrmStatemeteDeletedBill(this);
            frm.MdiParent = this;
            menuStrip.Enabled = false;
            frm.Show();
        }

        private void StatementExpensestoolStripMenuItem21_Click(object sender, EventArgs e)
        {
            FrmStatementExpenses frm = new FrmStatementExpenses(this);
            frm.MdiParent = this;
            menuStrip.Enabled = false;
            frm.Show();
        }

        /// <summary>
        /// Kept as fields across prints. The four report tables are cleared before each Fill;
        /// dtAttachments and dtlicense are not, so Fill appends to them, and the code always reads
        /// Rows[0].
        /// </summary>
        DataTable dtAttachments = new DataTable();
        DataTable dtSalesDiscount = new DataTable();
        DataTable dtCashDate = new DataTable();
        DataTable dtExpense = new DataTable();
        DataTable dtCasherDeletedBills = new DataTable();
        DataTable dtlicense = new DataTable();

        OleDbDataAdapter daAttachments, daSalesDiscount, daCashDate, daExpense, daCasherDeletedBills, dalicense;
        /// <summary>
        /// Builds one page in millimeters: a header image, then the shift summary drawn downward
        /// from y. The handler also inserts the summary into CashierMovementsStatementsTable, so
        /// each call of Print stores one row.
        /// </summary>
        private void printDocumentCloseCash_PrintPage(object sender, System.Drawing.Printing.PrintPageEventArgs e)
        {
            try
            {
                int imagewidth = 75;
                // General.height is both the image height and the first text baseline, so the text
                // starts just below the image.
                int y = General.height;
                e.Graphics.PageUnit = GraphicsUnit.Millimeter;
                daAttachments = new OleDbDataAdapter("Select * From AttachmentsTable Where ID=1", General.conn);
                daAttachments.Fill(dtAttachments);
                // The header image comes from AttachmentsTable row ID=1; a missing row throws at
                // Rows[0] and a null ImageData fails the byte[] cast.
                Image image1 = ByteArrayToImage((byte[])dtAttachments.Rows[0]["ImageData"]);
                e.Graphics.DrawImage(image1, 0, 0, imagewidth, y);
                dtCashDate.Clear();
                daCashDate = new OleDbDataAdapter("Select Background,CasherDate From CasherTable  Where  UserName =?", General.conn);
                daCashDate.SelectCommand.Parameters.AddWithValue("@UserName", General.UsernName);
                daCashDate.Fill(dtCashDate);
                // Row 0 is the cashier's own CasherTable row. If the user has no row, the indexer
                // throws; the catch below hands the error on to Close Cashbox, nothing logged.
                double ArrodaCash = Convert.ToDouble(dtCashDate.Rows[0][0]);
                // CasherDate marks the start of the shift; every sum below counts records from
                // this moment on.
                DateTime Date = Convert.ToDateTime(dtCashDate.Rows[0][1]);
                dtSalesDiscount.Clear();
                // BillDate >= Date with no upper bound, so bills dated after now would count too.
                daSalesDiscount = new OleDbDataAdapter("SELECT TotalPrice,Discount,UserName,BillDate FROM BillSoldTable WHERE  BillDate >= ? And UserName=?", General.conn);
                daSalesDiscount.SelectCommand.Parameters.Add("@BillDate", OleDbType.Date).Value = Date;
                daSalesDiscount.SelectCommand.Parameters.AddWithValue("@UserName", General.UsernName);
                daSalesDiscount.Fill(dtSalesDiscount);
                double Sales = 0;
                double Discount = 0;

                for (int i = 0; i < dtSalesDiscount.Rows.Count; i++)
                {
                    Sales = Sales + Convert.ToDouble(dtSalesDiscount.Rows[i][0].ToString());
                    Discount = Discount + Convert.ToDouble(dtSalesDiscount.Rows[i][1].ToString());
                }

                dtExpense.Clear();
                daExpense = new OleDbDataAdapter("SELECT ExpensesAmount,ExpensesDate,UserName FROM ExpensesTable WHERE  ExpensesDate >= ? And UserName=?", General.conn);
                daExpense.SelectCommand.Parameters.Add("@ExpensesDate", OleDbType.Date).Value = Date;
                daExpense.SelectCommand.Parameters.AddWithValue("@UserName", General.UsernName);
                daExpense.Fill(dtExpense);
                double Expense = 0;
                // Adds up this user's expense amounts since the shift start, in the same way as
                // the sales loop.
                for (int i = 0; i < dtExpense.Rows.Count; i++)
                {
                    Expense = Expense + Convert.ToDouble(dtExpense.Rows[i][0].ToString());
                }

                Double Count = 0;
                double Total = 0;

                dtCasherDeletedBills.Clear();
                // Deleted bills are bounded on both sides, from the shift start to now, unlike the
                // sales and expense queries.
                daCasherDeletedBills = new OleDbDataAdapter("select TotalPrice from BillDeletedHistory where ( BillDate >= ? and BillDate <= ? And UserName=?)", General.conn);
                daCasherDeletedBills.SelectCommand.Parameters.Add("@DateFrom", OleDbType.Date).Value = Date;
                daCasherDeletedBills.SelectCommand.Parameters.Add("@DateTo", OleDbType.Date).Value = System.DateTime.Now;
                daCasherDeletedBills.SelectCommand.Parameters.AddWithValue("@UserName", General.UsernName);
                daCasherDeletedBills.Fill(dtCasherDeletedBills);

                // Count is the number of deleted bills; Total below is the sum of their prices.
                Count = dtCasherDeletedBills.Rows.Count;

                for (int i = 0; i < dtCasherDeletedBills.Rows.Count; i++)
                {
                    Total = Total + Convert.ToDouble(dtCasherDeletedBills.Rows[i][0]);
                }
                // Shift length from CasherDate to now, used in the report line and in elapsed.
                TimeSpan ts = System.DateTime.Now - Date;
                // Each assignment inside new Point moves y before the line is drawn: +2 mm, then
                // 4, 4, 5, 3, and 6 mm per label. Each value line reuses the current y, so it
                // shares the row of its label.
                e.Graphics.DrawString("                                       " + Date + "          :من", new Font("Arial", 8, FontStyle.Bold), Brushes.Black, new Point(0, y = y + 2));
                e.Graphics.DrawString("                                       " + System.DateTime.Now + "          :الى", new Font("Arial", 8, FontStyle.Bold), Brushes.Black, new Point(0, y = y + 4));
                // "{00:00}" is format item 0 with format 00, so 7 hours prints as "07".
                e.Graphics.DrawString("                                             " + ts.Days + "وقت الكاشير:   " + string.Format("{00:00}", ts.Hours) + ":" + string.Format("{00:00}", ts.Minutes) + "          :ايام ", new Font("Arial", 8, FontStyle.Bold), Brushes.Black, new Point(0, y = y + 4));
                e.Graphics.DrawString("                                           " + General.UsernName + "          :اسم المستخدم ", new Font("Arial", 10, FontStyle.Bold), Brushes.Black, new Point(0, y = y + 5));
                e.Graphics.DrawString("--------------------------------------------------------------------------------------------------------", new Font("Arial", 8, FontStyle.Bold), Brushes.Black, new Point(0, y = y + 3));
                e.Graphics.DrawString("                                                            :ارضية الكاش", new Font("Arial", 8, FontStyle.Bold), Brushes.Black, new Point(0, y = y + 6));
                e.Graphics.DrawString("                                        " + string.Format("{0:N2}", ArrodaCash) + "                                 ", new Font("Arial", 8, FontStyle.Bold), Brushes.Black, new Point(0, y));
                e.Graphics.DrawString("                                                            :المبيعات", new Font("Arial", 8, FontStyle.Bold), Brushes.Black, new Point(0, y = y + 6));
                e.Graphics.DrawString("                                        " + string.Format("{0:N2}", Sales) + "          ", new Font("Arial", 8, FontStyle.Bold), Brushes.Black, new Point(0, y));
                e.Graphics.DrawString("                                                            :الخصومات", new Font("Arial", 8, FontStyle.Bold), Brushes.Black, new Point(0, y = y + 6));
                e.Graphics.DrawString("                                        " + string.Format("{0:N2}", Discount) + "           ", new Font("Arial", 8, FontStyle.Bold), Brushes.Black, new Point(0, y));
                e.Graphics.DrawString("                                                            :المصاريف", new Font("Arial", 8, FontStyle.Bold), Brushes.Black, new Point(0, y = y + 6));
                e.Graphics.DrawString("                                        " + string.Format("{0:N2}", Expense) + "           ", new Font("Arial", 8, FontStyle.Bold), Brushes.Black, new Point(0, y));
                e.Graphics.DrawString("                                                            :الفواتير المحدوفة", new Font("Arial", 8, FontStyle.Bold), Brushes.Black, new Point(0, y = y + 6));
                e.Graphics.DrawString("                                        " + Count.ToString() + "                                        ", new Font("Arial", 8, FontStyle.Bold), Brushes.Black, new Point(0, y));
                e.Graphics.DrawString("                                                            :قيمة الفواتير المحذوفة", new Font("Arial", 8, FontStyle.Bold), Brushes.Black, new Point(0, y = y + 6));
                e.Graphics.DrawString("                                        " + string.Format("{0:N2}", Total) + "                                              ", new Font("Arial", 8, FontStyle.Bold), Brushes.Black, new Point(0, y));
                e.Graphics.DrawString("                                    ---------------                                           ", new Font("Arial", 8, FontStyle.Bold), Brushes.Black, new Point(0, y = y + 3));
                e.Graphics.DrawString("                                                            :صافي المبيعات", new Font("Arial", 8, FontStyle.Bold), Brushes.Black, new Point(0, y = y + 6));
                // Net is Sales minus Expense; discounts and deleted bills are printed but not
                // subtracted. Example: Sales 500 and Expense 120 print 380.00.
                e.Graphics.DrawString("                                        " + string.Format("{0:N2}", Sales - Expense) + "                                   ", new Font("Arial", 8, FontStyle.Bold), Brushes.Black, new Point(0, y));

                // Days, hours and minutes, two digits each: 1 day, 3 hours and 5 minutes give
                // "01:03:05". Hours is the remainder below 24, not the total hours.
                string elapsed = string.Format("{00:00}", ts.Days) + ":" + string.Format("{00:00}", ts.Hours) + ":" + string.Format("{00:00}", ts.Minutes);
                cmdCashierMovmentStatment = new OleDbCommand("INSERT INTO CashierMovementsStatementsTable ( UserName, DateTimeFrom, DateTimeTo, CashierTime, CashBackground, TotalSales, TotalDiscount, TotalExpense, TotalBillsCount, TotalBillsDeletedAmount, Total) " +
                              "Values (?,?,?,?,?,?,?,?,?,?,?)", General.conn);
                // Parameters are added in the same order as the eleven columns, because OleDb
                // binds them by position.
                cmdCashierMovmentStatment.Parameters.AddWithValue("@UserName", General.UsernName);
                cmdCashierMovmentStatment.Parameters.Add("@DateTimeFrom", OleDbType.Date).Value = Date;
                cmdCashierMovmentStatment.Parameters.Add("@DateTimeTo", OleDbType.Date).Value = System.DateTime.Now;
                cmdCashierMovmentStatment.Parameters.AddWithValue("@CashierTime", elapsed);
                cmdCashierMovmentStatment.Parameters.AddWithValue("@CashBackground", ArrodaCash);
                cmdCashierMovmentStatment.Parameters.AddWithValue("@TotalSales", Sales);
                cmdCashierMovmentStatment.Parameters.AddWithValue("@TotalDiscount", Discount);
                cmdCashierMovmentStatment.Parameters.AddWithValue("@TotalExpense", Expense);
                // The deleted bill count is stored as a double, because Count is declared as
                // Double.
                cmdCashierMovmentStatment.Parameters.AddWithValue("@TotalBillsCount", Count);
                cmdCashierMovmentStatment.Parameters.AddWithValue("@TotalBillsDeletedAmount", Total);
                cmdCashierMovmentStatment.Parameters.AddWithValue("@Total", Sales - Expense);
                General.conn.Open();
                cmdCashierMovmentStatment.ExecuteNonQuery();
                General.conn.Close();
            }
            catch (Exception)
            {
                // Closes the shared connection, then rethrows so
                // CloseCashboxtoolStripMenuItem17_Click shows the error and skips the cashbox
                // reset.
                General.conn.Close();
                throw;
            }
        }

        /// <summary>
        /// FrmAttachments opens modally and gets no reference to this form, so the menu stays
        /// enabled.
        /// </summary>
        private void AttachmenttoolStripMenuItem5_Click(object sender, EventArgs e)
        {
            FrmAttachments frm = new FrmAttachments();
            frm.ShowDialog();
        }
        /// <summary>
        /// The prompt follows General.Language; on Yes, Application.Exit ends the whole app, not
        /// just this form.
        /// </summary>
        private void btnExit_Click(object sender, EventArgs e)
        {
            string exitMsg = "";
            if (General.Language == "ar-JO") exitMsg = "هل تريد اغلاق النظام ؟؟؟";
            if (General.Language == "en-US") exitMsg = "Exit the System ???";
            if (MessageBox.Show(exitMsg, "",
               MessageBoxButtons.YesNo,
               MessageBoxIcon.Question) == DialogResult.Yes)
                Application.Exit();
        }
        #endregion

        /// <summary>
        /// Stops at the first MdiClient found; it paints the area behind the child windows, not the
        /// form's own BackColor.
        /// </summary>
        private void ChangeBackColor()
        {
            foreach (Control ctrl in Controls)
            {
                MdiClient client = ctrl as MdiClient;
                if (client != null)
                {
                    client.BackColor = Color.WhiteSmoke;
                    break;
                }
            }
        }

        /// <summary>
        /// Opens FrmAttachments modally, the same as AttachmenttoolStripMenuItem5_Click.
        /// </summary>
        private void attatchmentToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FrmAttachments frm = new FrmAttachments();
            frm.ShowDialog();
        }

        /// <summary>
        /// Writes the bytes into a new MemoryStream and decodes them with useIcm false; a null
        /// array throws at b.Length, and bytes that are not an image make the Bitmap constructor
        /// throw.
        /// </summary>
        private Bitmap ByteArrayToImage(byte[] b)
        {
            // convert byte array to memory stream
            System.IO.MemoryStream ms = new System.IO.MemoryStream();
            ms.Write(b, 0, b.Length);

            // create new Bitmap from memory stream
            Bitmap bm = new Bitmap(ms, false);

            ms.Dispose();

            return bm;
        }
    }
}
