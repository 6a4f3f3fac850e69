using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Project3.Forms
{
    public partial class FrmMainBoard : Form
    {
        /// <summary>
        /// components holds the timer, so disposing the form stops the backup tick.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region InitializeComponent
        /// <summary>
        /// The menu starts disabled and the role-gated items start hidden. Nothing is reachable
        /// until license and login succeed and Authorization runs.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FrmMainBoard));
            this.menuStrip = new System.Windows.Forms.MenuStrip();
            this.toolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem2 = new System.Windows.Forms.ToolStripMenuItem();
            this.EnglishtoolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ArabictoolStripMenuItem4 = new System.Windows.Forms.ToolStripMenuItem();
            this.AttachmenttoolStripMenuItem5 = new System.Windows.Forms.ToolStripMenuItem();
            this.AddPrintertoolStripMenuItem6 = new System.Windows.Forms.ToolStripMenuItem();
            this.backupAndRestoreToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.LogouttoolStripMenuItem7 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem8 = new System.Windows.Forms.ToolStripMenuItem();
            this.AddUsertoolStripMenuItem9 = new System.Windows.Forms.ToolStripMenuItem();
            this.ChangePasswordtoolStripMenuItem10 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem11 = new System.Windows.Forms.ToolStripMenuItem();
            this.AddExpensetoolStripMenuItem12 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem13 = new System.Windows.Forms.ToolStripMenuItem();
            this.SaleScreentoolStripMenuItem14 = new System.Windows.Forms.ToolStripMenuItem();
            this.DailySalesWithDeletetoolStripMenuItem15 = new System.Windows.Forms.ToolStripMenuItem();
            this.DeletedBillHistorytoolStripMenuItem16 = new System.Windows.Forms.ToolStripMenuItem();
            this.requestAndDeliveryToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.CloseCashboxtoolStripMenuItem17 = new System.Windows.Forms.ToolStripMenuItem();
            this.StatementMenutoolStripMenuItem18 = new System.Windows.Forms.ToolStripMenuItem();
            this.StatementstoolStripMenuItem19 = new System.Windows.Forms.ToolStripMenuItem();
            this.StatemantDeletedBilltoolStripMenuItem20 = new System.Windows.Forms.ToolStripMenuItem();
            this.StatementExpensestoolStripMenuItem21 = new System.Windows.Forms.ToolStripMenuItem();
            this.cashierMovementsStatementsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.requestAndDeliveryStatementToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.categoryToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.editCategoryToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.addItemToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.informationToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.printDocumentCloseCash = new System.Drawing.Printing.PrintDocument();
            this.printPreviewDialogClsoeCash = new System.Windows.Forms.PrintPreviewDialog();
            this.timer = new System.Windows.Forms.Timer(this.components);
            this.label1 = new System.Windows.Forms.Label();
            this.btnExit = new System.Windows.Forms.Button();
            this.menuStrip.SuspendLayout();
            this.SuspendLayout();
            this.menuStrip.Enabled = false;
            this.menuStrip.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.menuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem1,
            this.toolStripMenuItem8,
            this.toolStripMenuItem11,
            this.toolStripMenuItem13,
            this.StatementMenutoolStripMenuItem18,
            this.categoryToolStripMenuItem,
            this.informationToolStripMenuItem});
            this.menuStrip.Location = new System.Drawing.Point(0, 0);
            this.menuStrip.Name = "menuStrip";
            this.menuStrip.Padding = new System.Windows.Forms.Padding(4, 1, 0, 1);
            this.menuStrip.Size = new System.Drawing.Size(802, 31);
            this.menuStrip.TabIndex = 6;
            this.menuStrip.Text = "menuStrip1";
            // 
            // toolStripMenuItem1
            // 
            this.toolStripMenuItem1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem2,
            this.AttachmenttoolStripMenuItem5,
            this.AddPrintertoolStripMenuItem6,
            this.backupAndRestoreToolStripMenuItem,
            this.LogouttoolStripMenuItem7});
            this.toolStripMenuItem1.Font = new System.Drawing.Font("Segoe UI", 14F);
            this.toolStripMenuItem1.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem1.Image")));
            this.toolStripMenuItem1.Name = "toolStripMenuItem1";
            this.toolStripMenuItem1.Size = new System.Drawing.Size(98, 29);
            this.toolStripMenuItem1.Text = "System";
            // 
            // toolStripMenuItem2
            // 
            this.toolStripMenuItem2.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.EnglishtoolStripMenuItem,
            this.ArabictoolStripMenuItem4});
            this.toolStripMenuItem2.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.toolStripMenuItem2.Image = global::Project3.Properties.Resources.internet;
            this.toolStripMenuItem2.Name = "toolStripMenuItem2";
            this.toolStripMenuItem2.Size = new System.Drawing.Size(221, 26);
            this.toolStripMenuItem2.Text = "Language";
            // 
            // EnglishtoolStripMenuItem
            // 
            this.EnglishtoolStripMenuItem.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.EnglishtoolStripMenuItem.Name = "EnglishtoolStripMenuItem";
            this.EnglishtoolStripMenuItem.Size = new System.Drawing.Size(130, 26);
            this.EnglishtoolStripMenuItem.Text = "English";
            this.EnglishtoolStripMenuItem.Click += new System.EventHandler(this.EnglishtoolStripMenuItem_Click);
            // 
            // ArabictoolStripMenuItem4
            // 
            this.ArabictoolStripMenuItem4.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.ArabictoolStripMenuItem4.Name = "ArabictoolStripMenuItem4";
            this.ArabictoolStripMenuItem4.Size = new System.Drawing.Size(130, 26);
            this.ArabictoolStripMenuItem4.Text = "العربيه";
            this.ArabictoolStripMenuItem4.Click += new System.EventHandler(this.ArabictoolStripMenuItem4_Click);
            // 
            // AttachmenttoolStripMenuItem5
            // 
            this.AttachmenttoolStripMenuItem5.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.AttachmenttoolStripMenuItem5.Image = global::Project3.Properties.Resources.attachment;
            this.AttachmenttoolStripMenuItem5.Name = "AttachmenttoolStripMenuItem5";
            this.AttachmenttoolStripMenuItem5.Size = new System.Drawing.Size(221, 26);
            this.AttachmenttoolStripMenuItem5.Text = "Add Attatchment";
            this.AttachmenttoolStripMenuItem5.Visible = false;
            this.AttachmenttoolStripMenuItem5.Click += new System.EventHandler(this.AttachmenttoolStripMenuItem5_Click);
            // 
            // AddPrintertoolStripMenuItem6
            // 
            this.AddPrintertoolStripMenuItem6.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.AddPrintertoolStripMenuItem6.Image = global::Project3.Properties.Resources.printer1;
            this.AddPrintertoolStripMenuItem6.Name = "AddPrintertoolStripMenuItem6";
            this.AddPrintertoolStripMenuItem6.Size = new System.Drawing.Size(221, 26);
            this.AddPrintertoolStripMenuItem6.Text = "Add Printers";
            this.AddPrintertoolStripMenuItem6.Visible = false;
            // 
            // backupAndRestoreToolStripMenuItem
            // 
            this.backupAndRestoreToolStripMenuItem.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.backupAndRestoreToolStripMenuItem.Image = global::Project3.Properties.Resources.backup;
            this.backupAndRestoreToolStripMenuItem.Name = "backupAndRestoreToolStripMenuItem";
            this.backupAndRestoreToolStripMenuItem.Size = new System.Drawing.Size(221, 26);
            this.backupAndRestoreToolStripMenuItem.Text = "Backup And Restore";
            this.backupAndRestoreToolStripMenuItem.Visible = false;
            this.backupAndRestoreToolStripMenuItem.Click += new System.EventHandler(this.backupAndRestoreToolStripMenuItem_Click);
            // 
            // LogouttoolStripMenuItem7
            // 
            this.LogouttoolStripMenuItem7.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.LogouttoolStripMenuItem7.Image = global::Project3.Properties.Resources.logout;
            this.LogouttoolStripMenuItem7.Name = "LogouttoolStripMenuItem7";
            this.LogouttoolStripMenuItem7.Size = new System.Drawing.Size(221, 26);
            this.LogouttoolStripMenuItem7.Text = "Logout";
            this.LogouttoolStripMenuItem7.Click += new System.EventHandler(this.LogouttoolStripMenuItem7_Click);
            // 
            // toolStripMenuItem8
            // 
            this.toolStripMenuItem8.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.AddUsertoolStripMenuItem9,
            this.ChangePasswordtoolStripMenuItem10});
            this.toolStripMenuItem8.Font = new System.Drawing.Font("Segoe UI", 14F);
            this.toolStripMenuItem8.Name = "toolStripMenuItem8";
            this.toolStripMenuItem8.Size = new System.Drawing.Size(70, 29);
            this.toolStripMenuItem8.Text = "Users";
            // 
            // AddUsertoolStripMenuItem9
            // 
            this.AddUsertoolStripMenuItem9.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.AddUsertoolStripMenuItem9.Image = global::Project3.Properties.Resources.add_contact__1_;
            this.AddUsertoolStripMenuItem9.Name = "AddUsertoolStripMenuItem9";
            this.AddUsertoolStripMenuItem9.Size = new System.Drawing.Size(205, 26);
            this.AddUsertoolStripMenuItem9.Text = "Add User";
            this.AddUsertoolStripMenuItem9.Visible = false;
            this.AddUsertoolStripMenuItem9.Click += new System.EventHandler(this.AddUsertoolStripMenuItem9_Click);
            // 
            // ChangePasswordtoolStripMenuItem10
            // 
            this.ChangePasswordtoolStripMenuItem10.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.ChangePasswordtoolStripMenuItem10.Image = global::Project3.Properties.Resources.locked;
            this.ChangePasswordtoolStripMenuItem10.Name = "ChangePasswordtoolStripMenuItem10";
            this.ChangePasswordtoolStripMenuItem10.Size = new System.Drawing.Size(205, 26);
            this.ChangePasswordtoolStripMenuItem10.Text = "Change Password";
            this.ChangePasswordtoolStripMenuItem10.Click += new System.EventHandler(this.ChangePasswordtoolStripMenuItem10_Click);
            // 
            // toolStripMenuItem11
            // 
            this.toolStripMenuItem11.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.AddExpensetoolStripMenuItem12});
            this.toolStripMenuItem11.Font = new System.Drawing.Font("Segoe UI", 14F);
            this.toolStripMenuItem11.Image = global::Project3.Properties.Resources.budget;
            this.toolStripMenuItem11.Name = "toolStripMenuItem11";
            this.toolStripMenuItem11.Size = new System.Drawing.Size(117, 29);
            this.toolStripMenuItem11.Text = "Expenses";
            // 
            // AddExpensetoolStripMenuItem12
            // 
            this.AddExpensetoolStripMenuItem12.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.AddExpensetoolStripMenuItem12.Image = global::Project3.Properties.Resources.money_bag;
            this.AddExpensetoolStripMenuItem12.Name = "AddExpensetoolStripMenuItem12";
            this.AddExpensetoolStripMenuItem12.Size = new System.Drawing.Size(170, 26);
            this.AddExpensetoolStripMenuItem12.Text = "Add Expense";
            this.AddExpensetoolStripMenuItem12.Click += new System.EventHandler(this.AddExpensetoolStripMenuItem12_Click);
            // 
            // toolStripMenuItem13
            // 
            this.toolStripMenuItem13.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.SaleScreentoolStripMenuItem14,
            this.DailySalesWithDeletetoolStripMenuItem15,
            this.DeletedBillHistorytoolStripMenuItem16,
            this.requestAndDeliveryToolStripMenuItem,
            this.CloseCashboxtoolStripMenuItem17});
            this.toolStripMenuItem13.Font = new System.Drawing.Font("Segoe UI", 14F);
            this.toolStripMenuItem13.Image = global::Project3.Properties.Resources.sales;
            this.toolStripMenuItem13.Name = "toolStripMenuItem13";
            this.toolStripMenuItem13.Size = new System.Drawing.Size(83, 29);
            this.toolStripMenuItem13.Text = "Sales";
            // 
            // SaleScreentoolStripMenuItem14
            // 
            this.SaleScreentoolStripMenuItem14.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.SaleScreentoolStripMenuItem14.Image = global::Project3.Properties.Resources.discount;
            this.SaleScreentoolStripMenuItem14.Name = "SaleScreentoolStripMenuItem14";
            this.SaleScreentoolStripMenuItem14.Size = new System.Drawing.Size(242, 26);
            this.SaleScreentoolStripMenuItem14.Text = "Sale Screen";
            this.SaleScreentoolStripMenuItem14.Click += new System.EventHandler(this.SaleScreentoolStripMenuItem14_Click);
            // 
            // DailySalesWithDeletetoolStripMenuItem15
            // 
            this.DailySalesWithDeletetoolStripMenuItem15.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.DailySalesWithDeletetoolStripMenuItem15.Image = global::Project3.Properties.Resources.statement1;
            this.DailySalesWithDeletetoolStripMenuItem15.Name = "DailySalesWithDeletetoolStripMenuItem15";
            this.DailySalesWithDeletetoolStripMenuItem15.Size = new System.Drawing.Size(242, 26);
            this.DailySalesWithDeletetoolStripMenuItem15.Text = "Daily Sales With Delete";
            this.DailySalesWithDeletetoolStripMenuItem15.Click += new System.EventHandler(this.DailySalesWithDeletetoolStripMenuItem15_Click);
            // 
            // DeletedBillHistorytoolStripMenuItem16
            // 
            this.DeletedBillHistorytoolStripMenuItem16.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.DeletedBillHistorytoolStripMenuItem16.Image = global::Project3.Properties.Resources.bin;
            this.DeletedBillHistorytoolStripMenuItem16.Name = "DeletedBillHistorytoolStripMenuItem16";
            this.DeletedBillHistorytoolStripMenuItem16.Size = new System.Drawing.Size(242, 26);
            this.DeletedBillHistorytoolStripMenuItem16.Text = "Deleted Bill History";
            this.DeletedBillHistorytoolStripMenuItem16.Visible = false;
            this.DeletedBillHistorytoolStripMenuItem16.Click += new System.EventHandler(this.DeletedBillHistorytoolStripMenuItem16_Click);
            // 
            // requestAndDeliveryToolStripMenuItem
            // 
            this.requestAndDeliveryToolStripMenuItem.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.requestAndDeliveryToolStripMenuItem.Image = global::Project3.Properties.Resources.delivery;
            this.requestAndDeliveryToolStripMenuItem.Name = "requestAndDeliveryToolStripMenuItem";
            this.requestAndDeliveryToolStripMenuItem.Size = new System.Drawing.Size(242, 26);
            this.requestAndDeliveryToolStripMenuItem.Text = "Request And Delivery";
            this.requestAndDeliveryToolStripMenuItem.Click += new System.EventHandler(this.requestAndDeliveryToolStripMenuItem_Click);
            // 
            // CloseCashboxtoolStripMenuItem17
            // 
            this.CloseCashboxtoolStripMenuItem17.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.CloseCashboxtoolStripMenuItem17.Image = global::Project3.Properties.Resources.cash_register;
            this.CloseCashboxtoolStripMenuItem17.Name = "CloseCashboxtoolStripMenuItem17";
            this.CloseCashboxtoolStripMenuItem17.Size = new System.Drawing.Size(242, 26);
            this.CloseCashboxtoolStripMenuItem17.Text = "Close Cashbox";
            this.CloseCashboxtoolStripMenuItem17.Click += new System.EventHandler(this.CloseCashboxtoolStripMenuItem17_Click);
            // 
            // StatementMenutoolStripMenuItem18
            // 
            this.StatementMenutoolStripMenuItem18.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.StatementstoolStripMenuItem19,
            this.StatemantDeletedBilltoolStripMenuItem20,
            this.StatementExpensestoolStripMenuItem21,
            this.cashierMovementsStatementsToolStripMenuItem,
            this.requestAndDeliveryStatementToolStripMenuItem});
            this.StatementMenutoolStripMenuItem18.Font = new System.Drawing.Font("Segoe UI", 14F);
            this.StatementMenutoolStripMenuItem18.Image = global::Project3.Properties.Resources.statement1;
            this.StatementMenutoolStripMenuItem18.Name = "StatementMenutoolStripMenuItem18";
            this.StatementMenutoolStripMenuItem18.Size = new System.Drawing.Size(132, 29);
            this.StatementMenutoolStripMenuItem18.Text = "Statements";
            this.StatementMenutoolStripMenuItem18.Visible = false;
            // 
            // StatementstoolStripMenuItem19
            // 
            this.StatementstoolStripMenuItem19.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.StatementstoolStripMenuItem19.Image = global::Project3.Properties.Resources.statement1;
            this.StatementstoolStripMenuItem19.Name = "StatementstoolStripMenuItem19";
            this.StatementstoolStripMenuItem19.Size = new System.Drawing.Size(305, 26);
            this.StatementstoolStripMenuItem19.Text = "Statements";
            this.StatementstoolStripMenuItem19.Click += new System.EventHandler(this.StatementstoolStripMenuItem19_Click);
            // 
            // StatemantDeletedBilltoolStripMenuItem20
            // 
            this.StatemantDeletedBilltoolStripMenuItem20.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.StatemantDeletedBilltoolStripMenuItem20.Image = global::Project3.Properties.Resources.bin;
            this.StatemantDeletedBilltoolStripMenuItem20.Name = "StatemantDeletedBilltoolStripMenuItem20";
            this.StatemantDeletedBilltoolStripMenuItem20.Size = new System.Drawing.Size(305, 26);
            this.StatemantDeletedBilltoolStripMenuItem20.Text = "Statemete Deleted Bill";
            this.StatemantDeletedBilltoolStripMenuItem20.Click += new System.EventHandler(this.StatemantDeletedBilltoolStripMenuItem20_Click);
            // 
            // StatementExpensestoolStripMenuItem21
            // 
            this.StatementExpensestoolStripMenuItem21.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.StatementExpensestoolStripMenuItem21.Image = global::Project3.Properties.Resources.expenses;
            this.StatementExpensestoolStripMenuItem21.Name = "StatementExpensestoolStripMenuItem21";
            this.StatementExpensestoolStripMenuItem21.Size = new System.Drawing.Size(305, 26);
            this.StatementExpensestoolStripMenuItem21.Text = "Statement Expenses";
            this.StatementExpensestoolStripMenuItem21.Click += new System.EventHandler(this.StatementExpensestoolStripMenuItem21_Click);
            // 
            // cashierMovementsStatementsToolStripMenuItem
            // 
            this.cashierMovementsStatementsToolStripMenuItem.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.cashierMovementsStatementsToolStripMenuItem.Image = global::Project3.Properties.Resources.counter;
            this.cashierMovementsStatementsToolStripMenuItem.Name = "cashierMovementsStatementsToolStripMenuItem";
            this.cashierMovementsStatementsToolStripMenuItem.Size = new System.Drawing.Size(305, 26);
            this.cashierMovementsStatementsToolStripMenuItem.Text = "Cashier Movements Statements";
            this.cashierMovementsStatementsToolStripMenuItem.Click += new System.EventHandler(this.cashierMovementsStatementsToolStripMenuItem_Click);
            // 
            // requestAndDeliveryStatementToolStripMenuItem
            // 
            this.requestAndDeliveryStatementToolStripMenuItem.Font = new System.Drawing.Font("Segoe UI", 12F);
            this.requestAndDeliveryStatementToolStripMenuItem.Image = global::Project3.Properties.Resources.delivery;
            this.requestAndDeliveryStatementToolStripMenuItem.Name = "requestAndDeliveryStatementToolStripMenuItem";
            this.requestAndDeliveryStatementToolStripMenuItem.Size = new System.Drawing.Size(305, 26);
            this.requestAndDeliveryStatementToolStripMenuItem.Text = "Request And Delivery Statement";
            this.requestAndDeliveryStatementToolStripMenuItem.Click += new System.EventHandler(this.requestAndDeliveryStatementToolStripMenuItem_Click);
            // 
            // categoryToolStripMenuItem
            // 
            this.categoryToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.editCategoryToolStripMenuItem,
            this.addItemToolStripMenuItem});
            this.categoryToolStripMenuItem.Font = new System.Drawing.Font("Segoe UI", 14F);
            this.categoryToolStripMenuItem.Image = global::Project3.Properties.Resources.category;
            this.categoryToolStripMenuItem.Name = "categoryToolStripMenuItem";
            this.categoryToolStripMenuItem.Size = new System.Drawing.Size(116, 29);
            this.categoryToolStripMenuItem.Text = "Category";
            this.categoryToolStripMenuItem.Visible = false;
            // 
            // editCategoryToolStripMenuItem
            // 
            this.editCategoryToolStripMenuItem.Font = new System.Drawing.Font("Segoe UI", 14F);
            this.editCategoryToolStripMenuItem.Image = global::Project3.Properties.Resources.grid;
            this.editCategoryToolStripMenuItem.Name = "editCategoryToolStripMenuItem";
            this.editCategoryToolStripMenuItem.Size = new System.Drawing.Size(197, 30);
            this.editCategoryToolStripMenuItem.Text = "Edit Category";
            this.editCategoryToolStripMenuItem.Click += new System.EventHandler(this.editCategoryToolStripMenuItem_Click);
            // 
            // addItemToolStripMenuItem
            // 
            this.addItemToolStripMenuItem.Font = new System.Drawing.Font("Segoe UI", 14F);
            this.addItemToolStripMenuItem.Image = global::Project3.Properties.Resources.apps;
            this.addItemToolStripMenuItem.Name = "addItemToolStripMenuItem";
            this.addItemToolStripMenuItem.Size = new System.Drawing.Size(197, 30);
            this.addItemToolStripMenuItem.Text = "Add Item";
            this.addItemToolStripMenuItem.Click += new System.EventHandler(this.addItemToolStripMenuItem_Click);
            // 
            // informationToolStripMenuItem
            // 
            this.informationToolStripMenuItem.Font = new System.Drawing.Font("Segoe UI", 14F);
            this.informationToolStripMenuItem.Image = global::Project3.Properties.Resources.information;
            this.informationToolStripMenuItem.Name = "informationToolStripMenuItem";
            this.informationToolStripMenuItem.Size = new System.Drawing.Size(139, 29);
            this.informationToolStripMenuItem.Text = "Information";
            this.informationToolStripMenuItem.Click += new System.EventHandler(this.informationToolStripMenuItem_Click);
            // 
            // printDocumentCloseCash
            // 
            this.printDocumentCloseCash.PrintPage += new System.Drawing.Printing.PrintPageEventHandler(this.printDocumentCloseCash_PrintPage);
            // 
            // printPreviewDialogClsoeCash
            // 
            this.printPreviewDialogClsoeCash.AutoScrollMargin = new System.Drawing.Size(0, 0);
            this.printPreviewDialogClsoeCash.AutoScrollMinSize = new System.Drawing.Size(0, 0);
            this.printPreviewDialogClsoeCash.ClientSize = new System.Drawing.Size(400, 300);
            this.printPreviewDialogClsoeCash.Enabled = true;
            this.printPreviewDialogClsoeCash.Icon = ((System.Drawing.Icon)(resources.GetObject("printPreviewDialogClsoeCash.Icon")));
            this.printPreviewDialogClsoeCash.Name = "printPreviewDialogClsoeCash";
            this.printPreviewDialogClsoeCash.UseAntiAlias = true;
            this.printPreviewDialogClsoeCash.Visible = false;
            // 
            // timer
            // 
            this.timer.Enabled = true;
            this.timer.Interval = 60000;
            this.timer.Tick += new System.EventHandler(this.timer_Tick);
            // 
            // label1
            // 
            this.label1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.label1.Image = global::Project3.Properties.Resources.whatsapp;
            this.label1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.label1.Location = new System.Drawing.Point(12, 416);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(184, 23);
            this.label1.TabIndex = 8;
            this.label1.Text = "Support Contact 0700000000";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // btnExit
            // 
            this.btnExit.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnExit.Image = global::Project3.Properties.Resources.cancel;
            this.btnExit.Location = new System.Drawing.Point(657, 380);
            this.btnExit.Name = "btnExit";
            this.btnExit.Size = new System.Drawing.Size(133, 56);
            this.btnExit.TabIndex = 9;
            this.btnExit.Text = "Exit";
            this.btnExit.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnExit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnExit.UseVisualStyleBackColor = true;
            this.btnExit.Click += new System.EventHandler(this.btnExit_Click);
            // 
            // FrmMainBoard
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.ClientSize = new System.Drawing.Size(802, 448);
            this.Controls.Add(this.btnExit);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.menuStrip);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.IsMdiContainer = true;
            this.Name = "FrmMainBoard";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "FrmMainBoard";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.menuStrip.ResumeLayout(false);
            this.menuStrip.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        /// <summary>
        /// The timer is registered in this container so that Dispose releases it.
        /// </summary>
        private IContainer components = null;
        #region Components
        MenuStrip menuStrip;
        ToolStripMenuItem toolStripMenuItem1;
        ToolStripMenuItem toolStripMenuItem2;
        ToolStripMenuItem EnglishtoolStripMenuItem;
        ToolStripMenuItem ArabictoolStripMenuItem4;
        ToolStripMenuItem AttachmenttoolStripMenuItem5;
        ToolStripMenuItem AddPrintertoolStripMenuItem6;
        ToolStripMenuItem backupAndRestoreToolStripMenuItem;
        ToolStripMenuItem LogouttoolStripMenuItem7;
        ToolStripMenuItem toolStripMenuItem8;
        ToolStripMenuItem AddUsertoolStripMenuItem9;
        ToolStripMenuItem ChangePasswordtoolStripMenuItem10;
        ToolStripMenuItem toolStripMenuItem11;
        ToolStripMenuItem AddExpensetoolStripMenuItem12;
        ToolStripMenuItem toolStripMenuItem13;
        ToolStripMenuItem SaleScreentoolStripMenuItem14;
        ToolStripMenuItem DailySalesWithDeletetoolStripMenuItem15;
        ToolStripMenuItem DeletedBillHistorytoolStripMenuItem16;
        ToolStripMenuItem requestAndDeliveryToolStripMenuItem;
        ToolStripMenuItem CloseCashboxtoolStripMenuItem17;
        ToolStripMenuItem StatementMenutoolStripMenuItem18;
        ToolStripMenuItem StatementstoolStripMenuItem19;
        ToolStripMenuItem StatemantDeletedBilltoolStripMenuItem20;
        ToolStripMenuItem StatementExpensestoolStripMenuItem21;
        ToolStripMenuItem cashierMovementsStatementsToolStripMenuItem;
        ToolStripMenuItem requestAndDeliveryStatementToolStripMenuItem;
        ToolStripMenuItem categoryToolStripMenuItem;
        ToolStripMenuItem editCategoryToolStripMenuItem;
        ToolStripMenuItem addItemToolStripMenuItem;
        ToolStripMenuItem informationToolStripMenuItem;

        System.Drawing.Printing.PrintDocument printDocumentCloseCash;
        PrintPreviewDialog printPreviewDialogClsoeCash;
        Timer timer;
        Label label1;
        Button btnExit;
        #endregion
    }
}
