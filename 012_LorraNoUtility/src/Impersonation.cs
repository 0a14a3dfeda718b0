/*
 * Runs code under another Windows account. The constructor keeps the domain, user name and
 * password. Enter logs that account on through LogonUser and impersonates the resulting token, and
 * Leave undoes the impersonation and closes the token. m_Context marks an active impersonation, so
 * a second Enter returns false and a Leave without an Enter does nothing. Enter logs failures and
 * returns false, while Leave logs failures and rethrows them.
 */
using System;
using System.Security.Permissions;
using System.Security.Principal;
using System.Runtime.InteropServices;

namespace AbstractPlus.Utility
{
    public class Impersonation
    {
        /// <summary>
        /// Errors are written to this logger, and the public property lets a caller replace the
        /// default instance.
        /// </summary>
        Logger logger = new Logger();

        public Logger Logger
        {
            get { return logger; }
            set { this.logger  = value; }
        }

        /// <summary>
        /// These are Win32 values for LogonUser: provider 0 is the system default, and logon type 2
        /// is an interactive logon.
        /// </summary>
        const int LOGON32_PROVIDER_DEFAULT = 0;
        const int LOGON32_LOGON_INTERACTIVE = 2;
        private string m_Domain;
        private string m_Password;
        private string m_Username;
        private IntPtr m_Token;
        private WindowsImpersonationContext m_Context;

        [DllImport("advapi32.dll", SetLastError = true)]
        public static extern bool LogonUser(String lpszUsername, String lpszDomain, String lpszPassword, int dwLogonType, int dwLogonProvider, ref IntPtr phToken);

        [DllImport("kernel32.dll", CharSet = CharSet.Auto)]
        public extern static bool CloseHandle(IntPtr handle);

        protected bool IsInContext
        {
            get
            {
                return (m_Context != null);
            }
        }

        public Impersonation(string domain, string username, string password)
        {
            m_Domain = domain;
            m_Username = username;
            m_Password = password;
        }

        [PermissionSet(SecurityAction.Demand, Name = "FullTrust")]
        public bool Enter()
        {
            if (IsInContext)
            {
                return false;
            }
            
            m_Token = new IntPtr(0);


            try
            {
                m_Token = IntPtr.Zero;
                
                // SetLastError = true on the import keeps the Win32 error code for
                // Marshal.GetLastWin32Error. Wrapping it in a Win32Exception gives the catch below
                // a readable message, and the failed logon then ends as a logged false return.
                bool bol = LogonUser(m_Username, m_Domain, m_Password, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, ref m_Token);

                if (!bol)
                {
                    int ret = Marshal.GetLastWin32Error();
                    throw new System.ComponentModel.Win32Exception(ret);
                }

                WindowsIdentity idFromToken = new WindowsIdentity(m_Token);
                m_Context = idFromToken.Impersonate();

                return true;

            }
            catch (Exception ex)
            {
                this.Logger.Write("Error occurred in Impersonation.Enter" + Environment.NewLine + ex.Message, true);
                return false;
            }
        }

        [PermissionSet(SecurityAction.Demand, Name = "FullTrust")]
        public void Leave()
        {
            try
            {
                if (!IsInContext)
                {
                    return;
                }
                // Undo restores the identity that was active before Enter. The token handle is
                // closed only after that, and clearing m_Context lets Enter be called again.
                m_Context.Undo();
                if (m_Token != IntPtr.Zero)
                {
                    CloseHandle(m_Token);
                }
                m_Context = null;
            }
            catch (Exception ex)
            {
                 this.Logger.Write("Error occurred in Impersonation.Leave" + Environment.NewLine + ex.Message, true);
                 throw ex;
            }
        }
    }
}
