/*
 * Declares the ADO Connection15 and Error COM interfaces with only their default string property,
 * plus ConnectModeEnum's access-mode flags.
 */
using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ADODB
{
    [ComImport, DefaultMember("ConnectionString"), Guid("00000515-0000-0010-8000-00AA006D2EA4")]
    public interface Connection15 : _ADO
    {
        [DispId(0)]
        string ConnectionString { [MethodImpl(MethodImplOptions.InternalCall), DispId(0)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
    }

    [ComImport, DefaultMember("Description"), Guid("00000500-0000-0010-8000-00AA006D2EA4")]
    public interface Error
    {

        [DispId(0)]
        string Description { [MethodImpl(MethodImplOptions.InternalCall), DispId(0)] [return: MarshalAs(UnmanagedType.BStr)] get; }
    }

    [Guid("00000521-0000-0010-8000-00AA006D2EA4")]
    public enum ConnectModeEnum
    {
        adModeUnknown = 0,
        adModeRead = 1,
        adModeWrite = 2,
        adModeReadWrite = 3,
        adModeShareDenyRead = 4,
        adModeShareDenyWrite = 8,
        adModeShareExclusive = 12,
        adModeShareDenyNone = 16,
        adModeRecursive = 0x400000
    }
}
