// Stand-in for the Stimulsoft wizard controls (Stimulsoft.Controls.StiWizard / StiWizardPage): a
// panel holding its pages, with the header and progress-tree properties the designer code sets.
using System.Drawing;
using System.Windows.Forms;

namespace Stimulsoft.Controls
{
    public class StiWizard : Panel
    {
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
