''' <summary>
''' The MDI window's abstract commands follow whether an abstract is open.
''' </summary>
Public Module MDIMenuStatus

    ''' <summary>
    ''' With no abstract selected (the MDI window just opened, or the abstract window closed) the
    ''' commands on an abstract are off and New, Open, Import, Extract and the Admin, Auditor and
    ''' Report menus are on; with one open, the reverse (as LoadAbstractPlusMain sets them).
    ''' </summary>
    Public Sub SetMDIMenuStatus()
        Dim bOpen As Boolean = g_iSelectedAbstract > 0
        With AbstractPlusMDI
            .MnuSaveAbstracts.Enabled = bOpen
            .MnuCloseAbstract.Enabled = bOpen
            .MnuPrintCurrent.Enabled = bOpen
            .MnuCopyAbstract.Enabled = bOpen AndAlso Not (g_bAudit Or g_bCaseFind)
            .TsbSave.Enabled = bOpen
            .TsbCloseAbstract.Enabled = bOpen
            .TsbPrintCurrent.Enabled = bOpen
            .TsbCopy.Enabled = .MnuCopyAbstract.Enabled
            .TsbReCheckEDITS.Enabled = bOpen
            .MnuNewAbstract.Enabled = Not bOpen
            .MnuOpenAbstract.Enabled = Not bOpen
            .MnuImportAbstracts.Enabled = Not bOpen
            .MnuExtractAbstracts.Enabled = Not bOpen
            .TsbNewAbstract.Enabled = Not bOpen
            .TsbOpenFindAbstract.Enabled = Not bOpen
            .TsbImport.Enabled = Not bOpen
            .TsbExport.Enabled = Not bOpen
            .AdminMenu.Enabled = Not bOpen
            .AuditorMenu.Enabled = Not bOpen
            .ReportMenu.Enabled = Not bOpen
        End With
    End Sub
End Module
