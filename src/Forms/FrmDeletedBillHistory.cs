namespace Project3.Forms
{
    /// <summary>Every deleted bill, newest first.</summary>
    public class FrmDeletedBillHistory : FrmListBase
    {
        public FrmDeletedBillHistory(FrmMainBoard frm) : base(frm, "Deleted Bill History")
        {
            pnlTop.Visible = false;
            LoadRows("Select TotalPrice, BillDate, UserName From BillDeletedHistory Order By BillDate Desc");
        }
    }
}
