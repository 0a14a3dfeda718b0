using System;
using System.Windows.Forms;
using System.Diagnostics;

namespace AbstractPlus.Autoupdate
{
    public class App
    {
        public void OpenApplication(string applicationWithPath)
        {
            ProcessStartInfo s;
            try
            {
                s = new ProcessStartInfo();
                s.FileName = applicationWithPath;
                s.WindowStyle = ProcessWindowStyle.Minimized;

                // Blocks until the started process waits for input; this throws for a process that
                // has no message loop.
                Process.Start(s).WaitForInputIdle();

            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in App.OpenApplication " + Environment.NewLine + e.Message, true);
                throw e;
            }

        }

        public bool CloseOpenedInstances(string appName)
        {
            try
            {
                foreach (Process p in Process.GetProcesses())
                {
                    // The match ignores case and uses the name without ".exe", so appName must be
                    // given without the extension. Mono reads a process's name only when asked,
                    // and one that has exited since the list was taken has none: it is skipped.
                    try
                    {
                        if (string.Compare(p.ProcessName.ToLower(), appName, true) == 0)
                        {
                            p.Kill();
                        }
                    }
                    catch (InvalidOperationException) { }
                }
                // Returns true whether or not any process matched.
                return true;
            }
            catch (NullReferenceException)
            {
                Common.objLogger.Write("No instances is running.", true);
                return true;
            }
            catch (Exception e1)
            {
                Common.objLogger.Write("Problem occurred in App.CloseAllOpenedInstances " + Environment.NewLine + e1.Message, true);
                throw e1;
            }
        }

    }
}
