/*
 * Each statement is a FrmDateRangeStatement given a title, a query and the columns to total; the
 * five subclasses differ only in those. The base frame holds the grid and the total line. This
 * class puts two date pickers and a Show button in the base's top panel. Show passes the picked
 * range to LoadRows, which runs the query and sums the named columns. Every query here keeps rows
 * whose date column is >= the first ? and < the second.
 */
using System;
using System.Windows.Forms;

namespace Project3.Forms
{
    /// <summary>
    /// A statement of the rows dated between two days the user picks, with their totals. The
    /// query's two ? take the first day at midnight and the day after the last, so both picked
    /// days count whole.
    /// </summary>
    public class FrmDateRangeStatement : FrmListBase
    {
        DateTimePicker dtpFrom = new DateTimePicker();
        DateTimePicker dtpTo = new DateTimePicker();
        Button btnShow = new Button();
        /// <summary>
        /// Kept as a field because LoadRows takes the query on each call rather than once.
        /// </summary>
        string query;

        public FrmDateRangeStatement(FrmMainBoard frm, string title, string query, params string[] totalColumns)
            : base(frm, title, totalColumns)
        {
            this.query = query;
            dtpFrom.Name = "dtpFrom";
            dtpTo.Name = "dtpTo";
            dtpFrom.Format = DateTimePickerFormat.Short;
            dtpTo.Format = DateTimePickerFormat.Short;
            btnShow.Name = "btnShow";
            btnShow.Text = "Show";
            btnShow.AutoSize = true;
            btnShow.Click += btnShow_Click;
            pnlTop.Controls.AddRange(new Control[] {
                new Label { Text = "From", AutoSize = true }, dtpFrom,
                new Label { Text = "To", AutoSize = true }, dtpTo, btnShow });
        }

        private void btnShow_Click(object sender, EventArgs e)
        {
            // Example: From the 3rd and To the 5th pass the 3rd at 00:00 and the 6th at 00:00, so
            // a row at 23:59 on the 5th is listed and one at 00:00 on the 6th is not.
            LoadRows(query, dtpFrom.Value.Date, dtpTo.Value.Date.AddDays(1));
        }
    }

    /// <summary>Sold bills and their discounts.</summary>
    public class FrmStatements : FrmDateRangeStatement
    {
        /// <summary>
        /// Since TotalPrice is saved already less the discount, the two sums show what was taken
        /// and what was given away over the range.
        /// </summary>
        public FrmStatements(FrmMainBoard frm) : base(frm, "Statements",
            "Select ID, TotalPrice, Discount, UserName, BillDate From BillSoldTable Where BillDate >= ? And BillDate < ? Order By BillDate",
            "TotalPrice", "Discount") { }
    }

    public class FrmStatemeteDeletedBill : FrmDateRangeStatement
    {
        public FrmStatemeteDeletedBill(FrmMainBoard frm) : base(frm, "Statemete Deleted Bill",
            "Select TotalPrice, BillDate, UserName From BillDeletedHistory Where BillDate >= ? And BillDate < ? Order By BillDate",
            "TotalPrice") { }
    }

    public class FrmStatementExpenses : FrmDateRangeStatement
    {
        public FrmStatementExpenses(FrmMainBoard frm) : base(frm, "Statement Expenses",
            "Select ExpensesItem, ExpensesAmount, ExpensesDate, UserName From ExpensesTable Where ExpensesDate >= ? And ExpensesDate < ? Order By ExpensesDate",
            "ExpensesAmount") { }
    }

    /// <summary>The slips Close Cashbox logged, by the time each was printed.</summary>
    public class FrmCashierMovementsStatements : FrmDateRangeStatement
    {
        public FrmCashierMovementsStatements(FrmMainBoard frm) : base(frm, "Cashier Movements Statements",
            "Select UserName, DateTimeFrom, DateTimeTo, CashierTime, CashBackground, TotalSales, TotalDiscount, TotalExpense, TotalBillsCount, TotalBillsDeletedAmount, Total From CashierMovementsStatementsTable Where DateTimeTo >= ? And DateTimeTo < ? Order By DateTimeTo",
            "Total") { }
    }

    public class FrmRequestAndDeliveryStatement : FrmDateRangeStatement
    {
        /// <summary>
        /// Amount is summed over the rows FrmRequestAndDelivery stamps with DateTime.Now when it
        /// saves.
        /// </summary>
        public FrmRequestAndDeliveryStatement(FrmMainBoard frm) : base(frm, "Request And Delivery Statement",
            "Select Details, Amount, RequestDate, UserName From RequestAndDeliveryTable Where RequestDate >= ? And RequestDate < ? Order By RequestDate",
            "Amount") { }
    }
}
