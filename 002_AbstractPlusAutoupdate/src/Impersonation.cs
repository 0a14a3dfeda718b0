/*
 * Runs code under another Windows account. Enter logs the stored domain, user and password on
 * through the Win32 LogonUser call, builds a WindowsIdentity from the returned token and
 * impersonates it on the current thread; Leave undoes that and closes the token. The two methods
 * share m_Token and m_Context, and a non-null m_Context marks the impersonated state, so calls
 * must pair Enter with Leave. Enter reports failure by logging and returning false, while Leave
 * logs and rethrows.
 */
using System;
using System.Runtime.InteropServices;
using System.Security.Principal;
using System.ComponentModel;
using System.Security.Permissions;

namespace AbstractPlus.Autoupdate
{
    /// <summary>
    /// Logon to a network share using the specified credentials.
    /// </summary>
    public class Impersonation
    {
        // Use an instance variable if you do not require a specific logging instance.
        private Logger logger = new Logger();

        /// <summary>
        /// Values of the Win32 LOGON32_PROVIDER_DEFAULT and LOGON32_LOGON_INTERACTIVE constants,
        /// passed to LogonUser.
        /// </summary>
        const int LOGON32_PROVIDER_DEFAULT = 0;
        const int LOGON32_LOGON_INTERACTIVE = 2;

        /// <summary>
        /// Logging instance for debugging purposes.
        /// </summary>
        public Logger Logger
        {
            get { return this.logger; }
            set { this.logger = value; }
        }

        private string m_Domain;
        private string m_Password;

        private string m_Username;

        IntPtr m_Token;

        /// <summary>
        /// Whether the context is currently impersonated.
        /// </summary>
        protected bool IsInContext { get { return this.m_Context != null; } }
             
        WindowsImpersonationContext m_Context;

        /// <summary>
        /// Logs on the given user and returns its token.
        /// </summary>
        [DllImport("advapi32.dll", SetLastError = true)]
        public static extern bool LogonUser(
            [MarshalAs(UnmanagedType.LPStr)] string lpszUsername,
            [MarshalAs(UnmanagedType.LPStr)] string lpszDomain,
            [MarshalAs(UnmanagedType.LPStr)] string lpszPassword,
            int dwLogonType,
            int dwLogonProvider,
            ref IntPtr phToken);

        /// <summary>
        /// Close an impersonation handle.
        /// </summary>
        [DllImport("kernel32.dll", CharSet = CharSet.Auto)]
        public extern static bool CloseHandle(IntPtr handle);

        public Impersonation(string domain, string username, string password)
        {
            this.m_Domain = domain;
            this.m_Username = username;
            this.m_Password = password;
        }

        [PermissionSet(SecurityAction.Demand, Name="FullTrust")]
        public bool Enter()
        {
            // A second Enter while impersonated returns false without logging on again, so the
            // first token and context are not overwritten.
            if (this.IsInContext) return false;
            this.m_Token = new IntPtr(0);

            try
            {
                this.m_Token = IntPtr.Zero;
                bool logonSuccessfull = LogonUser(
                    this.m_Username,
                    this.m_Domain,
                    this.m_Password,
                    LOGON32_LOGON_INTERACTIVE,
                    LOGON32_PROVIDER_DEFAULT,
                    ref this.m_Token);

                if (!logonSuccessfull)
                {
                    // GetLastWin32Error is meaningful here because the import sets SetLastError;
                    // the exception is caught below, logged and turned into a false result.
                    throw new Win32Exception(Marshal.GetLastWin32Error());
                }

                WindowsIdentity identity = new WindowsIdentity(this.m_Token);
                // From here until Leave calls Undo, the current thread acts as the logged-on user.
                this.m_Context = identity.Impersonate();
                
                return true;
            }
            catch (Exception err)
            {
                this.Logger.Write("Error occurred in Impersonation.Enter" + Environment.NewLine + err.Message, true);
                return false;
            }
        }

        [PermissionSet(SecurityAction.Demand, Name = "FullTrust")]
        public void Leave()
        {
            try
            {
                if (!this.IsInContext) return;

                // Undo restores the original identity before the token is closed; clearing
                // m_Context afterwards lets Enter be called again.
                this.m_Context.Undo();

                if (this.m_Token != IntPtr.Zero)
                {
                    CloseHandle(this.m_Token);
                }

                this.m_Context = null;
            }
            catch (Exception err)
            {
                this.Logger.Write("Error occurred in Impersonation.Leave" + Environment.NewLine + err.Message, true);
                throw err;
            }
        }
    }
}
