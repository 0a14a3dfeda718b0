/*
 * Wraps a native conversion library: V160ToV180 passes a string and record type to its exported
 * converter and reads the result back as an ANSI string, while MelneDexDllInfo builds version
 * details in managed code. Both methods log any exception under their own tag, then rethrow it.
 */
using System;
using System.Runtime.InteropServices;
using AbstractPlus.Logger;

namespace LorraNo.PriviNor
{
    public class Convert
    {
        [DllImport("NConv180.dll", ExactSpelling = false, EntryPoint = "nconv180_Convert_buffer_to_180")]
        public static extern IntPtr nconv180_Convert_buffer_to_180(string input, int rec_type);

        [DllImport("NConv180.dll", ExactSpelling = false, EntryPoint = "nconv_dll_info")]
        public static extern long nconv_dll_info(ref NConInfo info);

        /// <summary>
        /// Matches the native info record; each ByValTStr field marshals as an inline character
        /// array of SizeConst length, so longer text is cut to fit.
        /// </summary>
        public struct NConInfo
        {
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 16)]
            public string version;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 16)]
            public string datecreated;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 16)]
            public string timecreated;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 64)]
            public string credit;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 16)]
            public string csversion;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 64)]
            public string cstimestamp;
        };

        /// <summary>
        /// Fills the record locally without calling nconv_dll_info; date and time fields take the
        /// clock at call time.
        /// </summary>
        public NConInfo MelneDexDllInfo()
        {
            NConInfo info;
            try
            {
                info.credit = "";
                info.cstimestamp = "";
                info.csversion = "";
                info.datecreated = DateTime.Now.ToString();
                info.timecreated = DateTime.Now.TimeOfDay.ToString();
                info.version = "1.8.0";
                return info;
            }
            catch (Exception ex)
            {
                Log.Write(@"LorraNo.PriviNor\Convert.nconv_dll_info", ex.Message, true);
                throw ex;
            }
        }

        public string V160ToV180(string v160Input, int rec_type)
        {
            try
            {
                IntPtr ptr = nconv180_Convert_buffer_to_180(v160Input, rec_type);
                // Reads the native result up to its terminating null; a zero pointer yields null.
                return Marshal.PtrToStringAnsi(ptr);
            }
            catch (Exception ex)
            {
                Log.Write(@"LorraNo.PriviNor\Convert.V160ToV180", ex.Message, true);
                throw ex;
            }
            
        }
    }
}
