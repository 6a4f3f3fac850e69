using System;
using System.Windows.Forms;
using Project3;

// Shows the two department windows; the program ends when both are hidden with their X buttons.
static class Program
{
    [STAThread]
    static void Main()
    {
        Application.EnableVisualStyles();
        Form forms = new Forms_Form();
        Form lab = new LabTutors_Form();
        EventHandler quitWhenBothHidden = (s, e) => { if (!forms.Visible && !lab.Visible) Application.Exit(); };
        forms.VisibleChanged += quitWhenBothHidden;
        lab.VisibleChanged += quitWhenBothHidden;
        forms.Show();
        lab.Show();
        Application.Run();
    }
}
