using System.Windows.Forms;

namespace project3
{
    /// <summary>
    /// The drawing panel of Form1: a Panel that paints double-buffered, so the curves do not
    /// flicker while a point is dragged.
    /// </summary>
    public class DoubleBufferPanel : Panel
    {
        public DoubleBufferPanel()
        {
            SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint, true);
        }
    }
}
