// Written from its callers (017 EditHelper): an edit whose option a display overrides.
namespace AbstractPlus.EDITS50Wrapper
{
    public class EditsetException
    {
        public string EditName { get; set; }
        public int EditOption { get; set; }
    }
}
