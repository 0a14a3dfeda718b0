// Stands in for the EDITS 5.0 API declarations that were not in the first commit: the entry
// points of edits50.dll that EditsEngine calls, and the callbacks it hands to them. The engine
// itself is stubs/edits50 (native, found as libedits50.so beside this assembly).
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace AbstractPlus.EDITS50Wrapper
{
    public static class APIWrapper
    {
        private const string EditsDll = "edits50.dll";

        // Callbacks the engine makes into the wrapper; ptr2object is the context handed in.
        [UnmanagedFunctionPointer(CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public delegate void CallbackRunEdits(IntPtr ptr2object, string edit_tag, string edit_name, string admin_code, string error_type, string message);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public delegate void CallbackDisplayDataRecord(IntPtr ptr2object, int pkey, int start_pos, int field_number, int field_macro_order, string field_name, string display_name, int field_length, string data_type, string value);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public delegate void CallbackReadData(IntPtr ptr2object, string table, Int32 pkey, Int32 colOrder, string FieldName, string DataType, string DataValue);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public delegate void CallbackPKeys(IntPtr ptr2object, string table, Int32 pkey);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public delegate void CallbackTableStructure(IntPtr ptr2object, string table, Int32 column_order, string FieldName, string DataType, string Nullability, Int32 is_trigger_field, string default_value, string check_limit_to_list, string check_between);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public delegate void CallbackGetTableNames(IntPtr ptr2object, string table);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public delegate void CallbackDebugFunction(IntPtr ptr2object, int line_number, int line_executed, string AString);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public delegate void CallbackDebugVarsFunction(IntPtr ptr2object, int line_number, int iteration, string variable, string var_value, int is_string_var);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public delegate void CallbackDebugFieldsFunction(IntPtr ptr2Object, string fieldName);

        [DllImport(EditsDll, CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int Edit_Initialize(ref Int32 MetafileIndex, string FileName, StringBuilder ErrBuffer, int ErrBufferLength, ref Int32 Version);
        [DllImport(EditsDll, CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int Edit_LoadEditSet(Int32 MetafileIndex, string EditsetTag, string LayoutTag);
        [DllImport(EditsDll, CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int Edit_SetEditOptions(Int32 MetafileIndex, string EditsetTag, string EditTag, int Suppress, int SkipEmpty, int SkipFailed, int NoSkipsOverride);
        [DllImport(EditsDll, CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int Edit_RunEdits(Int32 MetafileIndex, string EditsetTag, string LayoutTag, string DataRecord, int ExecuteOption, ref int IssuesCount, IntPtr ptr2object, IntPtr CallbackRunEdits);
        [DllImport(EditsDll, CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int Edit_GetEditDetails(Int32 MetafileIndex, string EditTag, IntPtr ptr2object, IntPtr CallbackDisplayDataRecord);
        [DllImport(EditsDll, CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int Edit_UpdateRecordByTag(Int32 MetafileIndex, string LayoutTag, string DataRecord);
        [DllImport(EditsDll, CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int Edit_DebugEdit(Int32 MetafileIndex, string EditTag, string LayoutTag, string DataRecord, IntPtr ptr2object, IntPtr CallbackDebugFunction, IntPtr CallbackDebugVarsFunction, IntPtr CallbackDebugFieldsFunction, IntPtr CallbackRunEdits);
        [DllImport(EditsDll, CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int Edit_OpenCursor(Int32 MetafileIndex, string CursorName, string Sql);
        [DllImport(EditsDll, CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int Edit_ReadCursorData(Int32 MetafileIndex, string CursorName, IntPtr ptr2object, IntPtr CallbackReadData);
        [DllImport(EditsDll, CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int Edit_CursorNext(Int32 MetafileIndex, string CursorName);
        [DllImport(EditsDll, CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int Edit_CursorRowCount(Int32 MetafileIndex, string CursorName, ref int RowCount);
        [DllImport(EditsDll, CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int Edit_CursorColCount(Int32 MetafileIndex, string CursorName, ref int ColCount);
        [DllImport(EditsDll, CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int Edit_CloseCursor(Int32 MetafileIndex, string CursorName);
        [DllImport(EditsDll, CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int Edit_GetTableStructure(Int32 MetafileIndex, string TableName, IntPtr ptr2object, IntPtr CallbackTableStructure);
        [DllImport(EditsDll, CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int Edit_GetTableNames(Int32 MetafileIndex, IntPtr ptr2object, IntPtr CallbackGetTableNames);
        [DllImport(EditsDll, CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int Edit_GetPKeys(Int32 MetafileIndex, string TableName, string Filter, IntPtr ptr2object, IntPtr CallbackPKeys);
        [DllImport(EditsDll, CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int Edit_ReadData(Int32 MetafileIndex, string TableName, Int32 PKey, IntPtr ptr2object, IntPtr CallbackReadData);
        [DllImport(EditsDll, CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int Edit_GetEngineErrorsCount(Int32 MetafileIndex, ref Int32 ErrorCount);
        [DllImport(EditsDll, CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int Edit_GetEngineErrors(Int32 MetafileIndex, StringBuilder Buffer, int BufferLength);
    }
}
