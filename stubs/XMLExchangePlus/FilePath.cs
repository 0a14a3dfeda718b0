// Part of the XMLExchangePlus stand-in (NAACCR XML exchange library): finds a file named with
// Windows habits ('\' separators, any letter case) on a case-sensitive file system.
using System;
using System.IO;
using System.Linq;

namespace XMLExchangePlus
{
    internal static class FilePath
    {
        public static string Resolve(string path)
        {
            if (string.IsNullOrEmpty(path) || File.Exists(path) || Directory.Exists(path) || Path.DirectorySeparatorChar == '\\') return path;
            string[] parts = path.Replace('\\', '/').Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries);
            string current = path.StartsWith("/") || path.StartsWith("\\") ? "/" : Directory.GetCurrentDirectory();
            foreach (string part in parts)
            {
                string next = Path.Combine(current, part);
                if (!File.Exists(next) && !Directory.Exists(next) && Directory.Exists(current))
                    next = Directory.EnumerateFileSystemEntries(current)
                        .FirstOrDefault(e => string.Equals(Path.GetFileName(e), part, StringComparison.OrdinalIgnoreCase)) ?? next;
                current = next;
            }
            return current;
        }
    }
}
