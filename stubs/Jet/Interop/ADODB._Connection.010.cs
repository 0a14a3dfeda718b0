/*
 * Declares only ConnectionString, Close, Open and Mode; ADO's _Connection also exposes Execute,
 * State and transaction methods.
 */
namespace ADODB
{
    using System;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("00000550-0000-0010-8000-00AA006D2EA4"), DefaultMember("ConnectionString")]
    public interface _Connection : Connection15
    {
        [DispId(0)]
        new string ConnectionString { [DispId(0), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(0), MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(5), MethodImpl(MethodImplOptions.InternalCall)]
        void Close();
        [DispId(10), MethodImpl(MethodImplOptions.InternalCall)]
        void Open([In, MarshalAs(UnmanagedType.BStr)] string ConnectionString = "", [In, MarshalAs(UnmanagedType.BStr)] string UserID = "", [In, MarshalAs(UnmanagedType.BStr)] string Password = "", [In] int Options = -1);
        [DispId(16)]
        ConnectModeEnum Mode { [DispId(16), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(16), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
    }
}
