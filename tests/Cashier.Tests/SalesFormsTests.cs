/*
 * Drives the sale, cash-closing, bill and statement forms from the board menu and checks their
 * results in the database. The constructor seeds two items, so every test can add sale lines.
 * Forms that open modally are worked inside Ui.WhileOpen, whose callback gets each form as it
 * shows; non-modal forms are opened with Open or shown directly and pressed with Click.
 * Time-dependent tests place their rows relative to now or today, so the forms' date filters pick
 * or skip rows on known days. Totals are read back from tables and labels and compared with sums
 * worked out from the seeded values.
 */
using System;
using System.Data;
using System.Drawing.Printing;
using System.Linq;
using System.Windows.Forms;
using Project3;
using Project3.Forms;
using Xunit;

namespace Cashier.Tests
{
    /// <summary>
    /// The sale screen, Close Cashbox with its cash form, the daily bills with delete, the deleted
    /// history, requests and the five statements, each opened from the board's menu with the
    /// shipped Admin logged in. Close Cashbox prints on the default printer (cups-pdf).
    /// </summary>
    public class SalesFormsTests : AdminBoard
    {
        public SalesFormsTests()
        {
            // Two items in Drinks: Coffee at 2.5 and Tea at 1.25.
            FreshDatabase.Exec("Insert Into ItemsTable Values ('Coffee', 'Drinks', 2.5), ('Tea', 'Drinks', 1.25)");
        }

        [Fact]
        public void SaleScreenSavesTheLinesLessTheDiscountAsOneBill()
        {
            // The sale screen opens modally, so all its work happens in the callback while it is
            // shown.
            Ui.WhileOpen(() => Ui.Field<ToolStripMenuItem>(board, "SaleScreentoolStripMenuItem14").PerformClick(), f =>
            {
                ComboBox items = Ui.Find<ComboBox>(f, "cmbItem");
                // Index 0 is Coffee, as the total shows: 2 × 2.5 + 1 × 1.25 = 6.25, less the 0.5
                // discount, gives 5.75.
                items.SelectedIndex = 0;
                Click(f, "btnAdd", "txtQuantity", "2");
                items.SelectedIndex = 1;
                Click(f, "btnAdd", "txtQuantity", "1");
                Ui.Find<TextBox>(f, "txtDiscount").Text = "0.5";
                Assert.Equal("5.75", Ui.Find<Label>(f, "lblTotal").Text);
                // A successful save shows no message.
                Assert.Empty(Click(f, "btnSave"));
                // Closing the form ends the modal call and lets the checks below run.
                f.Close();
            });
            DataRow bill = FreshDatabase.Table("Select * From BillSoldTable").Rows.Cast<DataRow>().Single();
            // The stored total already has the discount taken off, and the discount is also kept
            // in its own column.
            Assert.Equal(5.75, bill["TotalPrice"]);
            Assert.Equal(0.5, bill["Discount"]);
            Assert.Equal("Admin", bill["UserName"]);
            Assert.InRange((DateTime)bill["BillDate"], DateTime.Now.AddMinutes(-1), DateTime.Now);
            // The board's menu is enabled again once the sale screen has closed.
            Assert.True(board.EnableMenuStrip);
        }

        [Fact]
        public void SaleScreenSavesNothingForAnEmptyBillOrANonNumber()
        {
            // Built with the board and shown without a modal loop, so Click can run each step in
            // sequence.
            FrmSales frm = new FrmSales(board);
            frm.Show();
            // A quantity that is not a number is refused before any line is added.
            Assert.Equal(new[] { "The quantity must be a number" }, Click(frm, "btnAdd", "txtQuantity", "two"));
            Assert.Equal(new[] { "The bill is empty" }, Click(frm, "btnSave"));
            // Adds one line, so the next save fails only because of the discount.
            Click(frm, "btnAdd", "txtQuantity", "1");
            Assert.Equal(new[] { "The discount must be a number" }, Click(frm, "btnSave", "txtDiscount", "a lot"));
            // None of the refused saves wrote a bill.
            Assert.Equal(0L, FreshDatabase.Scalar("Select Count(*) From BillSoldTable"));
            frm.Close();
        }

        [Fact]
        public void CloseCashboxPrintsAndLogsTheShiftThenTheCashFormOpensTheNext()
        {
            // The shift began two hours ago, which gives the "02:00" duration checked below.
            DateTime start = DateTime.Now.AddHours(-2);
            // Admin's cashbox is open with a float of 20, dated at the shift start.
            FreshDatabase.Exec("Update CasherTable Set Background=20, CashState=1, CasherDate=? Where UserName='Admin'", start);
            // Only the first bill counts: the 100 bill predates the shift and the 50 bill belongs
            // to another user, so sales are 30 with a discount of 2 and the bill count is 1.
            FreshDatabase.Exec("Insert Into BillSoldTable (TotalPrice, Discount, UserName, BillDate) Values (30, 2, 'Admin', ?), (100, 0, 'Admin', ?), (50, 0, 'Other', ?)",
                start.AddHours(1), start.AddHours(-1), start.AddHours(1));
            // An expense of 4 and a deleted bill of 6, both inside the shift, give the expense and
            // deleted-amount figures.
            FreshDatabase.Exec("Insert Into ExpensesTable Values ('Milk', 4, ?, 'Admin')", start.AddMinutes(5));
            FreshDatabase.Exec("Insert Into BillDeletedHistory Values (6, ?, 'Admin')", start.AddMinutes(10));
            ToolStripMenuItem closeCashbox = Ui.Field<ToolStripMenuItem>(board, "CloseCashboxtoolStripMenuItem17");
            int slipsPrinted = 0;
            // Counts the slips the board's close-cash document finishes printing.
            Ui.Field<PrintDocument>(board, "printDocumentCloseCash").EndPrint += (sender, e) => slipsPrinted++;

            // Answering No to the question prints nothing and writes no log row.
            Assert.Equal(new[] { "Close The Cash ???" }, Ui.Answer(DialogResult.No, closeCashbox.PerformClick));
            Assert.Equal(0L, FreshDatabase.Scalar("Select Count(*) From CashierMovementsStatementsTable"));

            // Answering Yes closes the shift, and then the cash form opens; saving 75 there opens
            // the next shift.
            var shown = Ui.WhileOpen(closeCashbox.PerformClick, f =>
            {
                if (f is FrmCash) Click(f, "btnSave", "txtBackground", "75");
                else f.DialogResult = DialogResult.Yes;
            });
            // The cash form is the last form shown, so it opens only after the closing has
            // finished.
            Assert.IsType<FrmCash>(shown.Last());
            Assert.Equal(1, slipsPrinted);
            DataRow log = FreshDatabase.Table("Select * From CashierMovementsStatementsTable").Rows.Cast<DataRow>().Single();
            // Substring(3) drops the first three characters of CashierTime and keeps the "02:00"
            // duration.
            Assert.Equal(new object[] { "Admin", "02:00", 20.0, 30.0, 2.0, 4.0, 1.0, 6.0, 26.0 },
                new[] { log["UserName"], ((string)log["CashierTime"]).Substring(3), log["CashBackground"], log["TotalSales"], log["TotalDiscount"],
                    log["TotalExpense"], log["TotalBillsCount"], log["TotalBillsDeletedAmount"], log["Total"] });
            DataRow cash = FreshDatabase.Table("Select * From CasherTable Where UserName='Admin'").Rows[0];
            // The cash form stores the new float, reopens the cashbox and dates it now.
            Assert.Equal(75.0, cash["Background"]);
            Assert.Equal(true, cash["CashState"]);
            Assert.InRange((DateTime)cash["CasherDate"], DateTime.Now.AddMinutes(-1), DateTime.Now);
        }

        [Fact]
        public void CloseCashboxWhoseSlipFailsSaysWhyAndKeepsTheShiftOpen()
        {
            DateTime start = DateTime.Now.AddHours(-2);
            // Only the date is moved, so the shift can be seen to be unchanged below.
            FreshDatabase.Exec("Update CasherTable Set CasherDate=? Where UserName='Admin'", start);
            // With no attachment row the slip cannot be built, and the error text reaches the
            // user.
            FreshDatabase.Exec("Delete From AttachmentsTable");
            var shown = Ui.WhileOpen(Ui.Field<ToolStripMenuItem>(board, "CloseCashboxtoolStripMenuItem17").PerformClick, f => f.DialogResult = DialogResult.Yes);
            Assert.Equal(new[] { "Close The Cash ???", "There is no row at position 0." }, shown.Select(Ui.MessageText));
            // CasherDate still equals the start exactly, so the shift was neither closed nor
            // reopened.
            Assert.Equal(start, FreshDatabase.Scalar("Select CasherDate From CasherTable Where UserName='Admin'"));
            // The failed closing writes no log row.
            Assert.Equal(0L, FreshDatabase.Scalar("Select Count(*) From CashierMovementsStatementsTable"));
        }

        [Fact]
        public void CashFormStoresNoCashThatIsNotANumber()
        {
            // In Arabic the refusal message is the Arabic text.
            General.Language = "ar-JO";
            FrmCash frm = new FrmCash();
            frm.Show();
            Assert.Equal(new[] { "المبلغ يجب ان يكون رقما" }, Click(frm, "btnSave", "txtBackground", "fifty"));
            // The float stays at 0, and the form stays open for another try.
            Assert.Equal(0.0, FreshDatabase.Scalar("Select Background From CasherTable Where UserName='Admin'"));
            Assert.True(frm.Visible);
            frm.Close();
        }

        [Fact]
        public void DailySalesListsTodaysBillsAndDeletingMovesTheSelectedOneToTheHistory()
        {
            DateTime today = DateTime.Today;
            // Two bills fall today at 00:01 and 00:02, and one falls at 23:59 yesterday.
            FreshDatabase.Exec("Insert Into BillSoldTable (TotalPrice, Discount, UserName, BillDate) Values (10, 1, 'Admin', ?), (7, 0, 'Other', ?), (99, 0, 'Admin', ?)",
                today.AddMinutes(1), today.AddMinutes(2), today.AddMinutes(-1));
            FrmDailyStatementAndDelete frm = Open<FrmDailyStatementAndDelete>("DailySalesWithDeletetoolStripMenuItem15");
            DataGridView grid = Ui.Find<DataGridView>(frm, "dgvRows");
            // Only today's two bills are listed.
            Assert.Equal(2, grid.Rows.Count);
            // 10 + 7 gives the total of 17.00, so yesterday's 99 is left out.
            Assert.StartsWith("TotalPrice: 17.00", Ui.Find<Label>(frm, "lblTotal").Text);

            // Row 1 is the 7 bill from Other.
            grid.CurrentCell = grid.Rows[1].Cells[0];
            Ui.Find<Button>(frm, "btnDelete").PerformClick();
            // The history row keeps the deleted bill's total, date and user.
            Assert.Equal(new object[] { 7.0, today.AddMinutes(2), "Other" }, FreshDatabase.Table("Select * From BillDeletedHistory").Rows[0].ItemArray);
            // The deleted bill leaves the bills table, while yesterday's 99 stays because it was
            // never listed.
            Assert.Equal(new object[] { 10.0, 99.0 }, FreshDatabase.Table("Select TotalPrice From BillSoldTable Order By ID").Rows.Cast<DataRow>().Select(r => r[0]));
            // The grid is reloaded after the delete.
            Assert.Equal(1, grid.Rows.Count);
            Close(frm);
        }

        [Fact]
        public void DeletedBillHistoryListsEveryDeletedBillNewestFirst()
        {
            // The rows are 40 days old, now and yesterday, so newest first gives the order 2, 3,
            // 1.
            FreshDatabase.Exec("Insert Into BillDeletedHistory Values (1, ?, 'Admin'), (2, ?, 'Admin'), (3, ?, 'Admin')",
                DateTime.Today.AddDays(-40), DateTime.Now, DateTime.Today.AddDays(-1));
            FrmDeletedBillHistory frm = Open<FrmDeletedBillHistory>("DeletedBillHistorytoolStripMenuItem16");
            // Every deleted bill is listed, including the 40-day-old one, with no date limit.
            Assert.Equal(new object[] { 2.0, 3.0, 1.0 }, Ui.Find<DataGridView>(frm, "dgvRows").Rows.Cast<DataGridViewRow>().Select(r => r.Cells["TotalPrice"].Value));
            Close(frm);
        }

        [Fact]
        public void RequestAndDeliveryAddsTheRequestForTheUserButNoAmountThatIsNotANumber()
        {
            FrmRequestAndDelivery frm = Open<FrmRequestAndDelivery>("requestAndDeliveryToolStripMenuItem");
            Assert.Equal(new[] { "The amount must be a number" }, Click(frm, "btnSave", "txtDetails", "Two pizzas", "txtAmount", "ten"));
            Assert.Empty(Click(frm, "btnSave", "txtDetails", "Two pizzas", "txtAmount", "12.5"));
            DataRow request = FreshDatabase.Table("Select * From RequestAndDeliveryTable").Rows.Cast<DataRow>().Single();
            Assert.Equal(new object[] { "Two pizzas", 12.5, "Admin" }, new[] { request["Details"], request["Amount"], request["UserName"] });
            Assert.InRange((DateTime)request["RequestDate"], DateTime.Now.AddMinutes(-1), DateTime.Now);
            Close(frm);
        }

        [Theory]
        [InlineData("StatementstoolStripMenuItem19", "Insert Into BillSoldTable (TotalPrice, Discount, UserName, BillDate) Values (?, 1, 'Admin', ?)", "TotalPrice")]
        [InlineData("StatemantDeletedBilltoolStripMenuItem20", "Insert Into BillDeletedHistory (TotalPrice, BillDate, UserName) Values (?, ?, 'Admin')", "TotalPrice")]
        [InlineData("StatementExpensestoolStripMenuItem21", "Insert Into ExpensesTable Values ('Milk', ?, ?, 'Admin')", "ExpensesAmount")]
        [InlineData("cashierMovementsStatementsToolStripMenuItem", "Insert Into CashierMovementsStatementsTable (UserName, Total, DateTimeTo) Values ('Admin', ?, ?)", "Total")]
        [InlineData("requestAndDeliveryStatementToolStripMenuItem", "Insert Into RequestAndDeliveryTable Values ('Pizza', ?, ?, 'Admin')", "Amount")]
        public void EachStatementListsTheRowsOfThePickedDaysWithTheirTotal(string menuItem, string insert, string totalColumn)
        {
            // The range runs from five days ago (first) to three days ago (last).
            DateTime last = DateTime.Today.AddDays(-3), first = last.AddDays(-2);
            // Each insert binds the amount and then the date to its two ? markers.
            FreshDatabase.Exec(insert, 5.0, first);
            // 23:00 on the last day counts, so the whole last day is inside the range.
            FreshDatabase.Exec(insert, 10.0, last.AddHours(23));
            // Midnight after the last day is outside the range.
            FreshDatabase.Exec(insert, 7.0, last.AddDays(1));
            // One minute before the first day is outside the range as well.
            FreshDatabase.Exec(insert, 9.0, first.AddMinutes(-1));
            Form frm = Open<Form>(menuItem);
            Ui.Find<DateTimePicker>(frm, "dtpFrom").Value = first;
            Ui.Find<DateTimePicker>(frm, "dtpTo").Value = last;
            Ui.Find<Button>(frm, "btnShow").PerformClick();
            Assert.Equal(2, Ui.Find<DataGridView>(frm, "dgvRows").Rows.Count);
            // Only 5 + 10 count, which gives 15.00.
            Assert.StartsWith(totalColumn + ": 15.00", Ui.Find<Label>(frm, "lblTotal").Text);
            Close(frm);
        }
    }
}
