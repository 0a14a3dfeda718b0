''' <summary>
''' The NAACCR items the TNM 7 code clears or defaults, by item number: each abstract field's
''' control is named after its item number.
''' </summary>
Public Enum NACCRField
    dateOfDiagnosis_Decoded = 390
    primarySite_Decoded = 400
    histologicTypeIcdO3_Decoded = 522
    summaryStagingFrom2004_2017_Decoded = 3020
    SummaryStaging_Eod_Decoded = 762
    tnmT_Decoded = 940
    tnmN_Decoded = 950
    tnmM_Decoded = 960
    tnmSstg_Decoded = 970
    tnmPrefix_Decoded = 980
    ajccTstgEd51_Decoded = 880
    ajccNstgEd51_Decoded = 890
    ajccMstgEd51_Decoded = 900
    ajccSstgEd51_Decoded = 910
    ajccPrefixEd51_Decoded = 920
    TNM_Edition_Number_Decoded = 1060
End Enum

''' <summary>
''' What General.DoErrorAction does after a TNM staging error (the code TNM_7_GetErrorMessage
''' sets: 1, a system exception, has no action; 2 is no disease site, 3 no schema discriminator,
''' 4 to 7 no default clinical T, N, M and stage group).
''' </summary>
Public Enum ErrorAction
    setTNMToDefaultValue = 2
    setSchemaDesctriptorToDefaultValue
    clinical_T_factor_error
    clinical_N_factor_error
    clinical_M_factor_error
    clinical_stage_group_factor_error
    pathological_T_factor_error
    pathological_N_factor_error
    pathological_M_factor_error
    pathological_stage_group_factor_error
    showErrorMsgOnly
    schemaDoesNotHaveStageGroup
    cannotDeriveStageGroup
    tnmStagingAlgorithmError
    unknownStageGroup
    requiredValueIsMissing
    cannotDeriveTAndNFromTNM
    cannotDeriveTFromT1
    cannotDeriveMFromM1
    clinicalValuesMustBeFromSameChart
    pathologicalValuesMustBeFromSameChart
    pathologicValuesUnknown
End Enum

''' <summary>The Collaborative Stage lookup tables opened directly, by CS table number.</summary>
Public Enum CommonLookups
    ''' <summary>CS Site-Specific Factor 25 (the schema discriminator table).</summary>
    CollabLookup = 34
End Enum

''' <summary>
''' An audit abstract's Completed status when it is final: 1 without and 3 with held status
''' (Abstract.RunEditAndDisplayUpdates.vb: 0 and 2 become 1 and 3 when no edit fails).
''' </summary>
Public Enum AbstractStatus
    F = 1
    FP = 3
End Enum

''' <summary>An audit abstract's Completed status while it is still being entered or reviewed.</summary>
Public Enum StatusMode
    AddMode = 0
    ViewMode = 2
End Enum
