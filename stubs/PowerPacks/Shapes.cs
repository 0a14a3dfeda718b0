// Stand-in for Microsoft.VisualBasic.PowerPacks (Visual Basic Power Packs): the LineShape and the
// ShapeContainer that draws it, the only members the forms use (a decorative line).
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Microsoft.VisualBasic.PowerPacks
{
    public abstract class Shape
    {
        public string Name { get; set; }
        public bool Visible { get; set; } = true;
        public Color BorderColor { get; set; } = SystemColors.WindowText;
        public int BorderWidth { get; set; } = 1;
        internal abstract void Draw(Graphics g);
    }

    public class LineShape : Shape
    {
        public int X1 { get; set; }
        public int Y1 { get; set; }
        public int X2 { get; set; }
        public int Y2 { get; set; }

        internal override void Draw(Graphics g)
        {
            using (var pen = new Pen(BorderColor, BorderWidth))
                g.DrawLine(pen, X1, Y1, X2, Y2);
        }
    }

    public class ShapeCollection : List<Shape>
    {
        readonly Control owner;
        internal ShapeCollection(Control owner) { this.owner = owner; }
        public new void AddRange(IEnumerable<Shape> shapes) { base.AddRange(shapes); owner.Invalidate(); }
    }

    /// <summary>A transparent surface over its form that paints its shapes.</summary>
    public class ShapeContainer : UserControl
    {
        public ShapeContainer()
        {
            Shapes = new ShapeCollection(this);
            Dock = DockStyle.Fill;
        }

        public ShapeCollection Shapes { get; }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            foreach (var s in Shapes)
                if (s.Visible) s.Draw(e.Graphics);
        }
    }
}
