// Written from its callers (001's ManageDisplayTypes): the option a display stores for an edit
// of its edit set, as the DAL's DisplayHandler.SaveEditExceptions reads it: NoEdit (the edit set's
// own option, 512) and Suppress (8) as whole values, Fail (skip if a field failed), Warn
// (suppress warnings) and Lost (skip if empty) as bits.
namespace AbstractPlus.EDITS50Wrapper
{
    public enum EncodedEditOption
    {
        NoEdit = 512,
        Suppress = 8,
        Fail = 2,
        Warn = 128,
        Lost = 1
    }
}
