/*
 * Drives the administration forms the way a user would and then reads the database directly to see
 * what each action stored or left alone. Each test opens its form through a board menu item, named
 * by its field, with Open. Click fills the named controls, presses a button and returns the texts
 * of the messages that appeared, so each assertion checks both the feedback and the table rows.
 * Modal forms go through Ui.WhileOpen, whose callback acts on each form as it shows.
 * FreshDatabase.Table and Scalar query the same database file the program writes to.
 */
using System;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Project3;
using Project3.Forms;
using Xunit;

namespace Cashier.Tests
{
    /// <summary>
    /// The users, category, item, expense, attachment, backup and information forms, each opened
    /// from the board's menu with the shipped Admin logged in.
    /// </summary>
    public class AdminFormsTests : AdminBoard
    {
        [Fact]
        public void AddUserAddsTheUserAndAClosedCashboxButNotAnEmptyFieldOrATakenName()
        {
            // Open takes the field name of the board's menu item, which is not the form's class
            // name.
            FrmUsers frm = Open<FrmUsers>("AddUsertoolStripMenuItem9");
            // The arguments after the button name are pairs: a control name, then the text it gets
            // before the click.
            Assert.Equal(new[] { "The user was added" }, Click(frm, "btnAdd", "txtUserName", "Sara", "txtPassword", "pw", "cmbAuthorization", "Owner"));
            // ItemArray holds the whole row in column order, so this pins the user name, password
            // and authorization and shows the table has no other column.
            Assert.Equal(new object[] { "Sara", "pw", "Owner" }, FreshDatabase.Table("Select * From UsersTable Where UserName='Sara'").Rows[0].ItemArray);
            // Adding a user also creates that user's cashbox row, which the following lines check
            // field by field.
            DataRow cash = FreshDatabase.Table("Select * From CasherTable Where UserName='Sara'").Rows[0];
            Assert.Equal(0.0, cash["Background"]);
            // A new cashbox starts closed with a zero float, dated at the moment the user was
            // added.
            Assert.Equal(false, cash["CashState"]);
            // The window allows up to one minute between the insert and this check.
            Assert.InRange((DateTime)cash["CasherDate"], DateTime.Now.AddMinutes(-1), DateTime.Now);

            // A taken name is refused even with a different password.
            Assert.Equal(new[] { "This user name already exists" }, Click(frm, "btnAdd", "txtUserName", "Sara", "txtPassword", "other"));
            // An empty password is enough to refuse, even with a new name.
            Assert.Equal(new[] { "Please fill in all the fields" }, Click(frm, "btnAdd", "txtUserName", "Omar", "txtPassword", ""));
            // A count of 1 over both names shows that neither refused attempt added a user: only
            // Sara's row is there.
            Assert.Equal(1L, FreshDatabase.Scalar("Select Count(*) From UsersTable Where UserName In ('Sara', 'Omar')"));
            // The cashbox table gets no row for a refused user either.
            Assert.Equal(1L, FreshDatabase.Scalar("Select Count(*) From CasherTable Where UserName In ('Sara', 'Omar')"));
            Close(frm);
        }

        [Fact]
        public void ChangePasswordStoresTheNewOneOnlyAfterTheOldOneMatches()
        {
            FreshDatabase.Exec("Insert Into UsersTable Values ('Other', 'admin', 'User')");
            FrmChangePassword frm = Open<FrmChangePassword>("ChangePasswordtoolStripMenuItem10");
            // With a wrong old password the stored one stays "admin", which the next line checks.
            Assert.Equal(new[] { "The old password is wrong" }, Click(frm, "btnSave", "txtOldPassword", "wrong", "txtNewPassword", "secret"));
            Assert.Equal("admin", FreshDatabase.Scalar("Select Password From UsersTable Where UserName='Admin'"));
            // No new password is passed here, so the text box still holds "secret" from the
            // refused attempt.
            Assert.Equal(new[] { "The password was changed" }, Click(frm, "btnSave", "txtOldPassword", "admin"));
            Assert.Equal("secret", FreshDatabase.Scalar("Select Password From UsersTable Where UserName='Admin'"));
            Assert.Equal("admin", FreshDatabase.Scalar("Select Password From UsersTable Where UserName='Other'"));
        }

        [Fact]
        public void EditCategoryAddsRenamesAndDeletes()
        {
            FreshDatabase.Exec("Insert Into CategoryTable Values ('Bread')");
            FrmCategory frm = Open<FrmCategory>("editCategoryToolStripMenuItem");
            ListBox list = Ui.Find<ListBox>(frm, "lstCategory");
            // Reads the stored names sorted and joined with commas, for example "Bread,Drinks".
            Func<string> names = () => string.Join(",", FreshDatabase.Table("Select CategoryName From CategoryTable Order By CategoryName").Rows.Cast<DataRow>().Select(r => r[0]));

            Assert.Empty(Click(frm, "btnAdd", "txtCategoryName", "Drinks"));
            Assert.Equal("Bread,Drinks", names());
            // After the add the list shows Bread, then Drinks, so index 1 renames Drinks.
            list.SelectedIndex = 1;
            Assert.Empty(Click(frm, "btnEdit", "txtCategoryName", "Juices"));
            Assert.Equal("Bread,Juices", names());
            // Index 0 is Bread, which the delete removes.
            list.SelectedIndex = 0;
            Assert.Empty(Click(frm, "btnDelete"));
            Assert.Equal("Juices", names());
            // The list is reloaded after the delete and shows only what is left in the table.
            Assert.Equal(new[] { "Juices" }, list.Items.Cast<object>().Select(list.GetItemText));
            // A second delete, with no item picked again, shows exactly one message and leaves
            // Juices in place.
            Assert.Single(Click(frm, "btnDelete"));
            Assert.Equal("Juices", names());
        }

        [Fact]
        public void AddItemStoresNameCategoryAndPriceButNotAnEmptyNameOrAPriceThatIsNoNumber()
        {
            // Seeds one category so the form has a category to pick.
            FreshDatabase.Exec("Insert Into CategoryTable Values ('Food')");
            FrmAddItem frm = Open<FrmAddItem>("addItemToolStripMenuItem");
            Assert.Equal(new[] { "The price must be a number" }, Click(frm, "btnAdd", "txtItemName", "Tea", "txtPrice", "abc"));
            // A name of only a space counts as empty, even with a valid price.
            Assert.Equal(new[] { "Please enter the item name and pick a category" }, Click(frm, "btnAdd", "txtItemName", " ", "txtPrice", "2"));
            Assert.Equal(new[] { "The item was added" }, Click(frm, "btnAdd", "txtItemName", "Tea", "txtPrice", "1.5"));
            // The row holds the name, the category and the price, stored as a double: 1.5, not the
            // text "1.5".
            Assert.Equal(new object[] { "Tea", "Food", 1.5 }, FreshDatabase.Table("Select * From ItemsTable").Rows.Cast<DataRow>().Single().ItemArray);
        }

        [Fact]
        public void AddExpenseStoresWhatAndHowMuchForTheUserDatedNow()
        {
            FrmExensesItem frm = Open<FrmExensesItem>("AddExpensetoolStripMenuItem12");
            Assert.Equal(new[] { "The amount must be a number" }, Click(frm, "btnAdd", "txtExpensesItem", "Water", "txtExpensesAmount", "two"));
            Assert.Equal(new[] { "The expense was added" }, Click(frm, "btnAdd", "txtExpensesItem", "Water", "txtExpensesAmount", "2.5"));
            DataRow row = FreshDatabase.Table("Select * From ExpensesTable").Rows.Cast<DataRow>().Single();
            // The expense is saved under the logged-in user, Admin.
            Assert.Equal(new object[] { "Water", 2.5, "Admin" }, new[] { row["ExpensesItem"], row["ExpensesAmount"], row["UserName"] });
            Assert.InRange((DateTime)row["ExpensesDate"], DateTime.Now.AddMinutes(-1), DateTime.Now);
        }

        [Fact]
        public void AddAttachmentReplacesTheLogoInRowOne()
        {
            string file = Path.GetTempFileName();
            // A 4×4 PNG with one red pixel gives the file real image bytes to compare.
            using (Bitmap bitmap = new Bitmap(4, 4)) { bitmap.SetPixel(0, 0, Color.Red); bitmap.Save(file, System.Drawing.Imaging.ImageFormat.Png); }
            // The form is modal: once it shows, its path is filled and Save is clicked from
            // its own message loop, and the message that follows is answered.
            Ui.WhileOpen(() => Ui.Field<ToolStripMenuItem>(board, "AttachmenttoolStripMenuItem5").PerformClick(), f =>
            {
                // Any other form that shows, the confirmation message, is answered OK.
                if (f is FrmAttachments)
                    f.BeginInvoke((Action)(() => Click(f, "btnSave", "txtPath", file)));
                else
                    f.DialogResult = DialogResult.OK;
            });
            DataTable rows = FreshDatabase.Table("Select ID, ImageData From AttachmentsTable");
            // A single row with ID 1 shows that the logo replaced the existing row rather than
            // adding a second one.
            Assert.Equal(1L, rows.Rows.Cast<DataRow>().Single()["ID"]);
            // The stored blob is the file's exact bytes.
            Assert.Equal(File.ReadAllBytes(file), rows.Rows[0]["ImageData"]);
        }

        [Fact]
        public void BackupCopiesTheDatabaseOutAndRestoreCopiesItBack()
        {
            FrmBackupAndRestore frm = Open<FrmBackupAndRestore>("backupAndRestoreToolStripMenuItem");
            // A backup onto the database itself (the dialog opens beside it) leaves it whole.
            Ui.Answer(DialogResult.OK, () => frm.Backup(FreshDatabase.DbPath));
            // The Admin row can still be read after the self-backup, so the file was not truncated
            // or damaged.
            Assert.Equal(1L, FreshDatabase.Scalar("Select Count(*) From UsersTable Where UserName='Admin'"));
            string copy = Path.GetTempFileName();
            Assert.Equal(new[] { "The backup was saved" }, Ui.Answer(DialogResult.OK, () => frm.Backup(copy)));
            // The backup is a byte-for-byte copy of the database file.
            Assert.Equal(File.ReadAllBytes(FreshDatabase.DbPath), File.ReadAllBytes(copy));
            // This row exists only after the backup, so it tells whether the restore really wrote
            // the old copy back.
            FreshDatabase.Exec("Insert Into CategoryTable Values ('After the backup')");
            Assert.Equal(new[] { "The database was restored" }, Ui.Answer(DialogResult.OK, () => frm.Restore(copy)));
            // The row is gone, so the restore replaced the whole file with the earlier copy.
            Assert.Equal(0L, FreshDatabase.Scalar("Select Count(*) From CategoryTable Where CategoryName='After the backup'"));
        }

        [Fact]
        public void InformationShowsNameVersionAndSupportContact()
        {
            FrmInformation frm = Open<FrmInformation>("informationToolStripMenuItem");
            // The name, version and contact labels are compared as exact texts.
            Assert.Equal("Cashier", Ui.Find<Label>(frm, "lblName").Text);
            Assert.Equal("Version 1.0.0.0", Ui.Find<Label>(frm, "lblVersion").Text);
            Assert.Equal("Support Contact 0700000000", Ui.Find<Label>(frm, "lblSupport").Text);
            Close(frm);
        }
    }
}
