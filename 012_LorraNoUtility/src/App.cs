/*
 * Starts an external program and terminates running processes by name, logging any failure through
 * Common.objLogger before rethrowing it. The two methods share no state and can be called in any
 * order.
 */
using System;
using System.Diagnostics;

namespace AbstractPlus.Utility
{
    public class App
    {

        /// <summary>
        /// This method will open a installed application
        /// </summary>
        /// <param name="applicationWithPath"></param>
        public void OpenApplication(string applicationWithPath)
        {
            try
            {
                ProcessStartInfo processInfo = new ProcessStartInfo();

                processInfo.FileName = applicationWithPath;
 
                // The program opens minimized, and FileName is used exactly as it was passed in.
                processInfo.WindowStyle = ProcessWindowStyle.Minimized;

                // Start the process with the info we specified and wait until it is idle.
                Process exeProcess = Process.Start(processInfo);
                // If the started process has no window, WaitForInputIdle throws, and the catch
                // below logs and rethrows that error.
                exeProcess.WaitForInputIdle();
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in App.OpenApplication " + System.Environment.NewLine + ex.Message , true);
                throw ex;
            }
        }

        /// <summary>
        /// This will Close all applications
        /// </summary>
        /// <returns></returns>
        public bool CloseOpenedInstances(string appName)
        {
            bool returnValue;
            string applicationName = string.Empty;

            try
            {
                Process[] processes = Process.GetProcesses();
                foreach (Process thisProc in processes)
                {
                    applicationName = thisProc.ProcessName;
                    applicationName = applicationName.ToLower();
                    // Every running process whose name equals appName, ignoring case, is killed,
                    // not just the first one. ProcessName has no .exe extension, so appName should
                    // not have one either.
                    if (string.Compare(applicationName, appName, true) == 0)
                    {
                        thisProc.Kill();
                    }
                }
                returnValue = true;
            }
            catch (NullReferenceException)
            {
                // A null reference during the scan is logged and still counts as success. Any
                // other exception is logged and rethrown, so the method never returns false.
                Common.objLogger.Write("No instances is running." , true);
                returnValue = true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in App.CloseAllOpenedInstances " + System.Environment.NewLine + ex.Message , true);
                throw ex;
            }
            return returnValue;
        }

    }
}
