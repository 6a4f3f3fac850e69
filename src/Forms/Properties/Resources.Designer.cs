namespace Project3.Properties
{
    using System.Drawing;

    /// <summary>
    /// The strongly typed access to Resources.resx, in the form the resource designer writes it.
    /// </summary>
    internal class Resources
    {
        private static System.Resources.ResourceManager resourceMan;

        internal static System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                {
                    resourceMan = new System.Resources.ResourceManager("Project3.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static System.Globalization.CultureInfo Culture { get; set; }

        internal static Bitmap internet { get { return (Bitmap)ResourceManager.GetObject("internet", Culture); } }
        internal static Bitmap attachment { get { return (Bitmap)ResourceManager.GetObject("attachment", Culture); } }
        internal static Bitmap printer1 { get { return (Bitmap)ResourceManager.GetObject("printer1", Culture); } }
        internal static Bitmap backup { get { return (Bitmap)ResourceManager.GetObject("backup", Culture); } }
        internal static Bitmap logout { get { return (Bitmap)ResourceManager.GetObject("logout", Culture); } }
        internal static Bitmap add_contact__1_ { get { return (Bitmap)ResourceManager.GetObject("add_contact__1_", Culture); } }
        internal static Bitmap locked { get { return (Bitmap)ResourceManager.GetObject("locked", Culture); } }
        internal static Bitmap budget { get { return (Bitmap)ResourceManager.GetObject("budget", Culture); } }
        internal static Bitmap money_bag { get { return (Bitmap)ResourceManager.GetObject("money_bag", Culture); } }
        internal static Bitmap sales { get { return (Bitmap)ResourceManager.GetObject("sales", Culture); } }
        internal static Bitmap discount { get { return (Bitmap)ResourceManager.GetObject("discount", Culture); } }
        internal static Bitmap statement1 { get { return (Bitmap)ResourceManager.GetObject("statement1", Culture); } }
        internal static Bitmap bin { get { return (Bitmap)ResourceManager.GetObject("bin", Culture); } }
        internal static Bitmap delivery { get { return (Bitmap)ResourceManager.GetObject("delivery", Culture); } }
        internal static Bitmap cash_register { get { return (Bitmap)ResourceManager.GetObject("cash_register", Culture); } }
        internal static Bitmap expenses { get { return (Bitmap)ResourceManager.GetObject("expenses", Culture); } }
        internal static Bitmap counter { get { return (Bitmap)ResourceManager.GetObject("counter", Culture); } }
        internal static Bitmap category { get { return (Bitmap)ResourceManager.GetObject("category", Culture); } }
        internal static Bitmap grid { get { return (Bitmap)ResourceManager.GetObject("grid", Culture); } }
        internal static Bitmap apps { get { return (Bitmap)ResourceManager.GetObject("apps", Culture); } }
        internal static Bitmap information { get { return (Bitmap)ResourceManager.GetObject("information", Culture); } }
        internal static Bitmap whatsapp { get { return (Bitmap)ResourceManager.GetObject("whatsapp", Culture); } }
        internal static Bitmap cancel { get { return (Bitmap)ResourceManager.GetObject("cancel", Culture); } }
    }
}
