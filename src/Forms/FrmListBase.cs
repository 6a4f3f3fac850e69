using System;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.Windows.Forms;

namespace Project3.Forms
{
    /// <summary>
    /// The shared frame of the list screens: a row of controls on top, the grid of rows and the
    /// totals of the named columns below. Closing it re-enables the board's menu, which the board
    /// disabled when it opened the form.
    /// </summary>
    public class FrmListBase : Form
    {
        protected FrmMainBoard frmMainBoard;
        protected FlowLayoutPanel pnlTop = new FlowLayoutPanel();
        protected DataGridView dgvRows = new DataGridView();
        protected Label lblTotal = new Label();
        protected DataTable dtRows = new DataTable();
        OleDbDataAdapter daRows;
        string[] totalColumns;

        public FrmListBase(FrmMainBoard frm, string title, params string[] totalColumns)
        {
            frmMainBoard = frm;
            this.totalColumns = totalColumns;
            pnlTop.Dock = DockStyle.Top;
            pnlTop.Height = 36;
            dgvRows.Name = "dgvRows";
            dgvRows.Dock = DockStyle.Fill;
            dgvRows.ReadOnly = true;
            dgvRows.AllowUserToAddRows = false;
            dgvRows.AllowUserToDeleteRows = false;
            dgvRows.MultiSelect = false;
            dgvRows.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dgvRows.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            lblTotal.Name = "lblTotal";
            lblTotal.Dock = DockStyle.Bottom;
            lblTotal.Height = 30;
            lblTotal.Font = new Font("Segoe UI", 12F, FontStyle.Bold);
            // The grid fills what the panel and the total line leave, so it is docked last.
            Controls.Add(dgvRows);
            Controls.Add(pnlTop);
            Controls.Add(lblTotal);
            Font = new Font("Segoe UI", 10F);
            ClientSize = new Size(760, 360);
            Text = title;
            FormClosed += (sender, e) => frmMainBoard.EnableMenuStrip = true;
        }

        /// <summary>
        /// Runs the query with the dates as its ? parameters, in order, and shows the rows and the
        /// sum of each total column.
        /// </summary>
        protected void LoadRows(string query, params DateTime[] dates)
        {
            daRows = new OleDbDataAdapter(query, General.conn);
            foreach (DateTime date in dates)
            {
                daRows.SelectCommand.Parameters.Add("@Date", OleDbType.Date).Value = date;
            }
            dtRows = new DataTable();
            daRows.Fill(dtRows);
            dgvRows.DataSource = dtRows;
            string total = "";
            foreach (string column in totalColumns)
            {
                double sum = 0;
                foreach (DataRow row in dtRows.Rows)
                {
                    sum = sum + Convert.ToDouble(row[column]);
                }
                total = total + column + ": " + string.Format("{0:N2}", sum) + "     ";
            }
            lblTotal.Text = total;
        }
    }
}
