# The NAACCR XML ids (naaccrId) of the layout items.
IDS = {10:'recordType',30:'registryType',50:'naaccrRecordVersion',45:'npiRegistryId',40:'registryId',60:'tumorRecordNumber',
20:'patientIdNumber',21:'patientSystemIdHosp',70:'addrAtDxCity',80:'addrAtDxState',100:'addrAtDxPostalCode',90:'countyAtDx',
110:'censusTract19708090',368:'censusBlockGroup197090',120:'censusCodSys19708090',364:'censusTrCert19708090',130:'censusTract2000',
362:'censusBlockGroup2000',365:'censusTrCertainty2000',150:'maritalStatusAtDx',160:'race1',161:'race2',162:'race3',163:'race4',164:'race5',
170:'raceCodingSysCurrent',180:'raceCodingSysOriginal',190:'spanishHispanicOrigin',200:'computedEthnicity',210:'computedEthnicitySource',
220:'sex',230:'ageAtDiagnosis',240:'dateOfBirth',270:'censusOccCode19702000',280:'censusIndCode19702000',290:'occupationSource',300:'industrySource',
330:'censusOccIndSys7000',191:'nhiaDerivedHispOrigin',192:'ihsLink',366:'gisCoordinateQuality',3300:'ruralurbanContinuum1993',
3310:'ruralurbanContinuum2003',102:'addrAtDxCountry',1832:'addrCurrentCountry',254:'birthplaceCountry',1944:'placeOfDeathCountry',
380:'sequenceNumberCentral',390:'dateOfDiagnosis',391:'dateOfDiagnosisFlag',400:'primarySite',410:'laterality',420:'histologyIcdO2',
430:'behaviorIcdO2',522:'histologicTypeIcdO3',523:'behaviorCodeIcdO3',440:'grade',490:'diagnosticConfirmation',500:'typeOfReportingSource',
501:'casefindingSource',540:'reportingFacility',550:'accessionNumberHosp',560:'sequenceNumberHospital',570:'abstractedBy',580:'dateOf1stContact',
610:'classOfCase',630:'primaryPayerAtDx',670:'rxHospSurgPrimSite',756:'tumorSizeSummary',759:'seerSummaryStage2000',764:'summaryStage2018',
772:'eodPrimaryTumor',774:'eodRegionalNodes',776:'eodMets',820:'regionalNodesPositive',830:'regionalNodesExamined',880:'tnmPathT',890:'tnmPathN',
900:'tnmPathM',910:'tnmPathStageGroup',920:'tnmPathDescriptor',930:'tnmPathStagedBy',940:'tnmClinT',950:'tnmClinN',960:'tnmClinM',
970:'tnmClinStageGroup',980:'tnmClinDescriptor',990:'tnmClinStagedBy',995:'ajccId',1060:'tnmEditionNumber',1001:'ajccTnmClinT',1002:'ajccTnmClinN',
1003:'ajccTnmClinM',1004:'ajccTnmClinStageGroup',1011:'ajccTnmPathT',1012:'ajccTnmPathN',1013:'ajccTnmPathM',1014:'ajccTnmPathStageGroup',
1031:'ajccTnmClinTSuffix',1032:'ajccTnmPathTSuffix',1034:'ajccTnmClinNSuffix',1035:'ajccTnmPathNSuffix',1182:'lymphVascularInvasion',
1200:'rxDateSurgery',1221:'rxDateChemoFlag',1220:'rxDateChemo',1290:'rxSummSurgPrimSite',1390:'rxSummChemo',1400:'rxSummHormone',1410:'rxSummBrm',
1501:'phase1DosePerFraction',1750:'dateOfLastContact',1760:'vitalStatus',1820:'addrCurrentState',1810:'addrCurrentCity',1830:'addrCurrentPostalCode',
1840:'countyCurrent',1842:'followUpContactCity',1844:'followUpContactState',1846:'followUpContactPostal',2085:'dateCaseInitiated',
2090:'dateCaseCompleted',2100:'dateCaseLastChanged',2117:'schemaIdVersionCurrent',2118:'schemaIdVersionOriginal',2156:'ajccApiVersionCurrent',
2157:'ajccApiVersionOriginal',2158:'ajccCancerSurvApiVersionCurrent',2159:'ajccCancerSurvApiVersionOriginal',2170:'vendorName',
2730:'csPreRxTumorSize',2735:'csPreRxExtension',2740:'csPreRxTumSzExtEval',2750:'csPreRxLymphNodes',2755:'csPreRxRegNodesEval',
2760:'csPreRxMetsAtDx',2765:'csPreRxMetsEval',2770:'csPostRxTumorSize',2775:'csPostRxExtension',2780:'csPostRxLymphNodes',2785:'csPostRxMetsAtDx',
2800:'csTumorSize',2810:'csExtension',2820:'csTumorSizeExtEval',2830:'csLymphNodes',2840:'csLymphNodesEval',2850:'csMetsAtDx',
2851:'csMetsAtDxBone',2852:'csMetsAtDxBrain',2853:'csMetsAtDxLiver',2854:'csMetsAtDxLung',2860:'csMetsEval',
2935:'csVersionInputOriginal',2936:'csVersionDerived',2937:'csVersionInputCurrent',2940:'derivedAjcc6T',2950:'derivedAjcc6TDescript',
2960:'derivedAjcc6N',2970:'derivedAjcc6NDescript',2980:'derivedAjcc6M',2990:'derivedAjcc6MDescript',3000:'derivedAjcc6StageGrp',
3010:'derivedSs1977',3020:'derivedSs2000',3030:'derivedAjccFlag',3040:'derivedSs1977Flag',3050:'derivedSs2000Flag',3400:'derivedAjcc7T',
3402:'derivedAjcc7TDescript',3410:'derivedAjcc7N',3412:'derivedAjcc7NDescript',3420:'derivedAjcc7M',3422:'derivedAjcc7MDescript',
3430:'derivedAjcc7StageGrp',3650:'npcrDerivedClinStgGrp',3655:'npcrDerivedPathStgGrp',3800:'schemaId',3843:'gradeClinical',3844:'gradePathological',
3845:'gradePostTherapy',3926:'schemaDiscriminator1',3927:'schemaDiscriminator2',3928:'schemaDiscriminator3',3827:'estrogenReceptorSummary',
3915:'progesteroneRecepSummary',3855:'her2OverallSummary',3882:'lnPositiveAxillaryLevel1To2',3902:'psaLabValue',3840:'gleasonScoreClinical',
3841:'gleasonScorePathological',3818:'breslowTumorThickness',3817:'boneInvasion'}
CSSSF = {2880:1,2890:2,2900:3,2910:4,2920:5,2930:6}
for i in range(19): CSSSF[2861+i]=7+i
for n,i in CSSSF.items(): IDS[n]='csSiteSpecificFactor%d'%i
IDS.update({2230:'nameLast',2240:'nameFirst',2250:'nameMiddle',2300:'medicalRecordNumber',2320:'socialSecurityNumber'})
IDS.update({2260:'namePrefix',2270:'nameSuffix',2280:'nameAlias',2390:'nameMaiden',2290:'nameSpouseParent',2310:'militaryRecordNoSuffix',
2330:'addrAtDxNoStreet',2335:'addrAtDxSupplementl',2350:'addrCurrentNoStreet',2355:'addrCurrentSupplementl',2360:'telephone',
2380:'dcStateFileNumber',2394:'followUpContactName',2392:'followupContactNoSt',2393:'followupContactSuppl',1847:'followUpContactCountry',
2352:'latitude',2354:'longitude',2520:'textDxProcPe',2530:'textDxProcXRayScan',2540:'textDxProcScopes',2550:'textDxProcLabTests',
2560:'textDxProcOp',2570:'textDxProcPath',2580:'textPrimarySiteTitle',2590:'textHistologyTitle',2600:'textStaging',2680:'textRemarks',
2690:'textPlaceOfDiagnosis'})
IDS.update({3922:'responseToNeoadjuvantTherapy',3937:'separateTumorNodules',3939:'visceralParietalPleuralInvasion',3829:'esophagusAndEgjTumorEpicenter'})
IDS.update({3440:'derivedPrerx7T',3442:'derivedPrerx7TDescrip',3450:'derivedPrerx7N',3452:'derivedPrerx7NDescrip',3460:'derivedPrerx7M',
3462:'derivedPrerx7MDescrip',3470:'derivedPrerx7StageGrp',3480:'derivedPostrx7T',3482:'derivedPostrx7N',3490:'derivedPostrx7M',
3492:'derivedPostrx7StgeGrp',3600:'derivedNeoadjuvRxFlag',1632:'neoadjuvantTherapy',1633:'neoadjuvantTherapyClinicalResponse',
1634:'neoadjuvantTherapyTreatmentEffect',1068:'gradePostTherapyClin',2610:'rxTextSurgery',2620:'rxTextRadiation',2630:'rxTextRadiationOther',
2640:'rxTextChemo',2650:'rxTextHormone',2660:'rxTextBrm',2670:'rxTextOther'})
IDS.update({310:'textUsualOccupation',320:'textUsualIndustry'})
