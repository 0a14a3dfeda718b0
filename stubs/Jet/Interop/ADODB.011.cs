/*
 * Declares COM interop interfaces for ADO and ADOX as embedded TypeIdentifier copies carrying
 * DispIds and marshaling attributes. They expose a connection's ConnectionString, Open, Close,
 * Mode and State, an error's Description, and an index collection's enumerator and Append.
 */
namespace ADODB
{
    using System;
    using System.Collections;
    using System.ComponentModel;
    using System.Diagnostics.CodeAnalysis;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.CustomMarshalers;

    [ComImport, GuidAttribute("00000515-0000-0010-8000-00AA006D2EA4"), DefaultMember("ConnectionString"), TypeIdentifier]
    public interface Connection15 : _ADO
    {
        [DispId(0)]
        string ConnectionString { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
    }

    /// <summary>
    /// This stub's Error declares only Description, whereas ADO's Error also exposes Number,
    /// Source, SQLState and NativeError.
    /// </summary>
    [Guid("00000500-0000-0010-8000-00AA006D2EA4"), ComImport, DefaultMember("Description"), TypeIdentifier]
    public interface Error
    {
        [DispId(0)]
        string Description { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0)] [return: MarshalAs(UnmanagedType.BStr)] get; }
    }

    /// <summary>
    /// Only a few connection members are declared here, whereas ADO's Connection also offers
    /// Execute, BeginTrans, CommitTrans and RollbackTrans, among others.
    /// </summary>
    [Guid("00000550-0000-0010-8000-00AA006D2EA4"), DefaultMember("ConnectionString"), ComImport, TypeIdentifier]
    public interface _Connection : Connection15
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)]
        void Close();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(10)]
        void Open([In, MarshalAs(UnmanagedType.BStr)] string ConnectionString = "", [In, MarshalAs(UnmanagedType.BStr)] string UserID = "", [In, MarshalAs(UnmanagedType.BStr)] string Password = "", [In] int Options = -1);

        [DispId(0)]
        string ConnectionString { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x10)]
        ADODB.ConnectModeEnum Mode { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x10)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x10)] [param: In] set; }

        [DispId(0x12)]
        int State { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x12)] get; }
    }
}

namespace ADOX
{
    using System;
    using System.Collections;
    using System.ComponentModel;
    using System.Diagnostics.CodeAnalysis;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.CustomMarshalers;

    /// <summary>
    /// DefaultMember names Item, yet this stub declares neither Item nor Delete, both of which the
    /// ADOX Indexes collection provides.
    /// </summary>
    [Guid("00000620-0000-0010-8000-00AA006D2EA4"), ComImport, DefaultMember("Item"), TypeIdentifier]
    public interface Indexes : _Collection
    {
        [DispId(-4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef=typeof(EnumeratorToEnumVariantMarshaler))]
        IEnumerator GetEnumerator();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030001)]
        void Append([In, MarshalAs(UnmanagedType.Struct)] object Item, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Columns);
    }
}
