// Stand-in for Windows Notepad (notepad.exe), which Linux lacks: a plain text window with
// File > Open, Save As and Exit, started by AbstractPlus from its working folder.
using System;
using System.IO;
using System.Windows.Forms;

namespace Notepad
{
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            var text = new TextBox { Multiline = true, ScrollBars = ScrollBars.Both, WordWrap = false, Dock = DockStyle.Fill, AcceptsTab = true };
            var form = new Form { Text = "Untitled - Notepad", Width = 640, Height = 480 };
            var file = new MenuItem("&File");
            file.MenuItems.Add("&Open...", (s, e) =>
            {
                using (var dlg = new OpenFileDialog { Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*" })
                    if (dlg.ShowDialog(form) == DialogResult.OK) { text.Text = File.ReadAllText(dlg.FileName); form.Text = Path.GetFileName(dlg.FileName) + " - Notepad"; }
            });
            file.MenuItems.Add("Save &As...", (s, e) =>
            {
                using (var dlg = new SaveFileDialog { Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*" })
                    if (dlg.ShowDialog(form) == DialogResult.OK) { File.WriteAllText(dlg.FileName, text.Text); form.Text = Path.GetFileName(dlg.FileName) + " - Notepad"; }
            });
            file.MenuItems.Add("E&xit", (s, e) => form.Close());
            form.Menu = new MainMenu(new[] { file });
            form.Controls.Add(text);
            if (args.Length > 0 && File.Exists(args[0])) { text.Text = File.ReadAllText(args[0]); form.Text = Path.GetFileName(args[0]) + " - Notepad"; }
            Application.Run(form);
        }
    }
}
