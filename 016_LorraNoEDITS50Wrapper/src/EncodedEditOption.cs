// Written from its callers (001's ManageDisplayTypes): the option a display stores for an edit
// of its edit set, as the DAL's DisplayHandler.SaveEditExceptions reads it: NoEdit (the edit set's
// own option, 512) and Suppress (8) as whole values, and as bits the grid's Empty, Failed and
// Warning columns: Fail (stored as skip if empty, 1), Warn (skip if a field failed, 2) and Lost
// (suppress warnings, 128).
namespace AbstractPlus.EDITS50Wrapper
{
    public enum EncodedEditOption
    {
        NoEdit = 512,
        Suppress = 8,
        Fail = 1,
        Warn = 2,
        Lost = 128
    }
}
