// Stand-in for AxAcroPDFLib.AxAcroPDF, the Adobe Acrobat PDF ActiveX control, which no Linux
// machine has: a plain control that shows the path of the document it is given.
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace AxAcroPDFLib
{
    public class AxAcroPDF : Control, ISupportInitialize
    {
        string source;

        /// <summary>Kept for the designer code; the ActiveX state is not used.</summary>
        public AxHost.State OcxState { get; set; }

        /// <summary>The document shown.</summary>
        public string src
        {
            get { return source; }
            set { source = value; Invalidate(); }
        }

        public void BeginInit() { }
        public void EndInit() { }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            e.Graphics.Clear(SystemColors.Window);
            if (source != null)
                TextRenderer.DrawText(e.Graphics, source, Font, new Point(4, 4), SystemColors.WindowText);
        }
    }
}
