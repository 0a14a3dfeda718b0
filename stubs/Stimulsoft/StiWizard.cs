// Stand-in for the Stimulsoft wizard controls (Stimulsoft.Controls.StiWizard / StiWizardPage): a
// panel holding its pages, shown one at a time under a header with Back/Next/Finish/Cancel, with
// the header and progress-tree properties the designer code sets.
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Stimulsoft.Controls
{
    public class StiWizard : Panel
    {
        readonly Label header = new Label { Dock = DockStyle.Top, Height = 40, Font = new Font(FontFamily.GenericSansSerif, 10f, FontStyle.Bold) };
        readonly FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 36, FlowDirection = FlowDirection.RightToLeft };
        readonly Button back = new Button { Text = "< Back" }, next = new Button { Text = "Next >" }, finish = new Button { Text = "Finish" }, cancel = new Button { Text = "Cancel" };
        int page;

        public StiWizard()
        {
            buttons.Controls.AddRange(new Control[] { cancel, finish, next, back });
            back.Click += (s, e) => Go(page - 1);
            next.Click += (s, e) => Go(page + 1);
            finish.Click += (s, e) => End(DialogResult.OK);
            cancel.Click += (s, e) => End(DialogResult.Cancel);
        }

        StiWizardPage[] Pages => Controls.OfType<StiWizardPage>().ToArray();

        /// <summary>The pages are shown one at a time, under a header with the page's description.</summary>
        protected override void OnHandleCreated(System.EventArgs e)
        {
            base.OnHandleCreated(e);
            Controls.Add(header);
            Controls.Add(buttons);
            Go(0);
        }

        void Go(int i)
        {
            var pages = Pages;
            if (i < 0 || i >= pages.Length) return;
            page = i;
            for (int k = 0; k < pages.Length; k++) pages[k].Visible = k == i;
            header.Text = pages[i].Description ?? pages[i].Text;
            back.Enabled = i > 0;
            next.Enabled = i < pages.Length - 1;
        }

        void End(DialogResult result)
        {
            var form = FindForm();
            if (form == null) return;
            form.DialogResult = result;
            form.Close();
        }

        public Color ContentColor { get; set; }
        public Image HeaderBackgroundImage { get; set; }
        public Color HeaderColor { get; set; }
        public Font HeaderDescriptionFont { get; set; }
        public Color HeaderTextColor { get; set; }
        public Font HeaderTitleFont { get; set; }
        public bool HelpButtonVisible { get; set; }
        public Color ProgressTreeBackColor { get; set; }
        public Image ProgressTreeBackgroundImage { get; set; }
        public bool ProgressTreeOneLevel { get; set; }
        public Color ProgressTreeTextColor { get; set; }
        public bool ShowHeaderImageAtRight { get; set; }
        public bool ShowProgressLine { get; set; }
        public Font TreeProgressFont { get; set; }
    }

    public class StiWizardPage : Panel
    {
        public string Description { get; set; }
    }
}
