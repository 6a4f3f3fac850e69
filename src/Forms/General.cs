using System.Data.OleDb;
using System.IO;

namespace Project3
{
    /// <summary>
    /// What the forms share: the one connection on Project2.accdb beside the exe, the logged-in
    /// user, the current language and the height in millimetres of the logo on the cash slip.
    /// </summary>
    public static class General
    {
        public static OleDbConnection conn = new OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + Path.Combine(Path.GetDirectoryName(typeof(General).Assembly.Location), "Project2.accdb"));
        public static string UsernName = "";
        public static string Language = Properties.Settings.Default.Language;
        public static int height = 30;
    }
}
