' Holds one Logger that the project shares as objLogger.
Imports AbstractPlus.Utility

Namespace LorraNo.Edits
Module GlobalVariables
    Public objLogger As New Logger
End Module
End Namespace
