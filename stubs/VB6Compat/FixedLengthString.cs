// Stands in for Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString (the VB6 "String * n"):
// a string that always holds its length, starting as null characters; a value set is cut or
// padded with spaces to that length.
namespace Microsoft.VisualBasic.Compatibility.VB6
{
    public class FixedLengthString
    {
        private readonly int maxChars;
        private string value;

        public FixedLengthString(int MaxChars)
        {
            maxChars = MaxChars;
            value = new string('\0', MaxChars);
        }

        public string Value
        {
            get { return value; }
            set
            {
                string text = value ?? "";
                this.value = text.Length >= maxChars ? text.Substring(0, maxChars) : text.PadRight(maxChars);
            }
        }
    }
}
