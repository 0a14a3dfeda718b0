/*
 * Declares COM interop interfaces for the ADOX Columns and Indexes collections, each exposing an
 * enumerator and an Append method with optional arguments.
 */
using System;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.CustomMarshalers;

namespace ADOX
{
    [Guid("0000061D-0000-0010-8000-00AA006D2EA4"), ComImport, DefaultMember("Item")]
    public interface Columns : _Collection, System.Collections.IEnumerable
    {
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
        [DispId(0x60030001)]
        void Append([MarshalAs(UnmanagedType.Struct), In] object Item, [In] DataTypeEnum Type = DataTypeEnum.adVarWChar, [In] int DefinedSize = 0);
    }

    [DefaultMember("Item"), Guid("00000620-0000-0010-8000-00AA006D2EA4"), ComImport]
    public interface Indexes : _Collection, System.Collections.IEnumerable
    {
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
        [DispId(0x60030001)]
        void Append([MarshalAs(UnmanagedType.Struct), In] object Item, [Optional, In, MarshalAs(UnmanagedType.Struct)] object Columns);
    }
}
