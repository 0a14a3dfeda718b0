// Written from its callers in EditsEngine (it was not in the first commit): the engine's pending
// error messages as one text.
using System;
using System.Text;

namespace AbstractPlus.EDITS50Wrapper
{
    public static class Common
    {
        /// <summary>
        /// Reads the messages the engine holds for this metafile index (or the ones left by a
        /// failed Edit_Initialize, index -1), one a line.
        /// </summary>
        public static string GetEngineErrors(int MetafileIndex)
        {
            StringBuilder Buffer = new StringBuilder(4000);
            APIWrapper.Edit_GetEngineErrors(MetafileIndex, Buffer, Buffer.Capacity);
            return Buffer.ToString();
        }
    }
}
