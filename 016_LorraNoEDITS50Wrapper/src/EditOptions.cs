// Written from its callers (001's display-type screens): the bits of an edit's EditOption and of
// an edit set's execute option.
using System;

namespace AbstractPlus.EDITS50Wrapper
{
    [Flags]
    public enum EditOptions
    {
        NoSkip = 0,
        SkipEmpty = 1,
        SkipFail = 2,
        SkipEditIfAnyFieldFails = 1,
        SkipEditIfAnyFieldBlankOrFails = 2,
        Suppress = 8,
        NeverEnabled = 8,
        SuppressWarn = 128,
        SuppressWarningsIfEditFails = 128,
        EditMode = 512,
        NOLOGIC = 1024
    }
}
