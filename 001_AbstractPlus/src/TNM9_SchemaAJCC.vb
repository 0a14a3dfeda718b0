' Wraps a TNM9_Stage instance to pick the staging schema for one case and to expose what depends
' on it: schema IDs for the "eod" and "tnm" algorithms, their error codes, discriminator tables,
' data-item tables, SSDI lists and version strings. Callers set the case fields (diagnosis year,
' site, histology, behavior, sex, age, discriminators, edition, algorithm type) through plain
' setters. Most getters then re-run GetSchemaID with those fields, so each read reflects the
' current values. As a side effect, those reads overwrite shared fields such as _SchemaID,
' _SchemaError and _AJCCID. Reading one property can therefore change what another returns, so all
' case fields should be assigned before any derived property is read.
Imports AbstractPlus.TNM9
Imports TNM9_Staging


Public Class TNM9_SchemaAJCC

    'A schema is a collection of two or more tables along with one or more discriminators (or algorithms) used to chose the appropriate table(s) to apply. The NAACCR rules for selecting the schema are based on: Site/behavior/histology (covered in chapter 5), Date of diagnosis, Patient’s sex (for sex-specific sites), Patient’s age (for selected sites), and Selected tumor characteristics (for site/histologies that discriminate ‘tables’).

    'NOTE:  In addition to this primary site/histology/behavior algorithm, the rules for choosing the appropriate schema may also include selected tumor characteristics (such as mucin production and/or signet ring cell morphology for colorectal adenocarcinoma), the patient’s age at diagnosis, and the patient’s sex. The AJCC lists these additional criteria in the AJCC staging form supplement so the schema is easily identified. However, if no schema is displayed in response to the primary site/histology/behavior identified, you should go back to the site/histology/behavior algorithm in Chapter 5. Schema selection is always by site/histology/behavior first. If the site/histology/behavior combination is not listed in the algorithm, it is an even stronger sign that one or more data items in the site/histology/behavior combination is incorrect.


    Private _schemaTitle As String = ""
    ''' <summary>
    ''' The title comes from the eod schema whose ID is already in _SchemaID, and this getter does
    ''' not re-run the lookup. Read SchemaID or another refreshing property first; otherwise the
    ''' title belongs to whatever ID was last stored. It is empty when no schema matches.
    ''' </summary>
    Public Property SchemaTitle() As String
        Get
            '
            '     Get the schema title.
            '
            _Schema = _Stage.GetSchemaByID("eod", _TNMEdition, _SchemaID)
            If _Schema IsNot Nothing Then
                _schemaTitle = _Schema.Title
            Else
                _schemaTitle = ""
            End If


            Return _schemaTitle
        End Get
        Set(ByVal value As String)
            ' A title assigned here lasts only until the next read, which always recomputes it.
            _schemaTitle = value
        End Set
    End Property
    Private _libVersion As String = ""
    Public Property LibraryVersion() As String
        Get
            ' GetVersion fills both the library and base version strings in one call, so each of
            ' these three getters refreshes both fields and copies the base version into
            ' _DllVersion.
            _Stage.GetVersion(_libVersion, _baseVersion)
            _DllVersion = _baseVersion

            Return _libVersion
        End Get
        Set(ByVal value As String)
            _libVersion = value
        End Set
    End Property
    Private _baseVersion As String = ""
    'AJCC_Schema_eod_X_XXX.dll  < Baseversion
    Public Property BaseVersion() As String
        Get
            _Stage.GetVersion(_libVersion, _baseVersion)
            _DllVersion = _baseVersion

            Return _baseVersion
        End Get
        Set(ByVal value As String)
            _baseVersion = value
        End Set
    End Property

    Private _DllVersion As String
    Public Property DllVersion() As String
        Get
            _Stage.GetVersion(_libVersion, _baseVersion)
            _DllVersion = _baseVersion

            ' Reads return the base version; a value passed to the setter lasts only until the
            ' next read overwrites _DllVersion.
            Return _baseVersion
        End Get
        Set(ByVal value As String)
            _DllVersion = value
        End Set
    End Property

    ''' <summary>
    ''' The single stage instance that every lookup in this class goes through.
    ''' </summary>
    Private _Stage As New TNM9_Stage()
    Dim _StagingHelper As New TNM9.SSDI()
    Private _TNMEdition As String
    Public Property TNMEdition() As String
        Get
            ' Reading the edition also refreshes the ID for the current algorithm. "tnm" writes
            ' through the AJCCID setter and "eod" through the SchemaID setter, storing the raw
            ' library result without the year gate those getters apply. Any other algorithm type
            ' leaves both IDs as they were.
            If AlgorithmType = "tnm" Then
                AJCCID = _Stage.GetSchemaID(AlgorithmType, _DxYear, _PrimarySite, _Histology, _Behavior, _Sex, _DxAge, _SchemaDiscriminator1, _SchemaDiscriminator2, _TNMEdition, _SchemaError)

            ElseIf AlgorithmType = "eod" Then
                SchemaID = _Stage.GetSchemaID(AlgorithmType, _DxYear, _PrimarySite, _Histology, _Behavior, _Sex, _DxAge, _SchemaDiscriminator1, _SchemaDiscriminator2, _TNMEdition, _SchemaError)

            End If

            Return _TNMEdition
        End Get
        Set(ByVal value As String)
            _TNMEdition = value
        End Set
    End Property
    Private _SEERVersion As String
    Public Property SEERVersion() As String
        Get
            ' Always fetched from the stage library, so a value assigned through the setter lasts
            ' only until the next read; AJCCVersion works the same way.
            _SEERVersion = _Stage.GetSEERVersion()

            Return _SEERVersion
        End Get
        Set(ByVal value As String)
            _SEERVersion = value
        End Set
    End Property

    ''' <summary>
    ''' Held as text, but the ID getters compare it with 2018 numerically. For example, "2019"
    ''' passes, while "2017" or "" makes them return an empty ID.
    ''' </summary>
    Private _DxYear As String
    Public Property DxYear() As String
        Get
            Return _DxYear
        End Get
        Set(ByVal value As String)
            _DxYear = value

        End Set
    End Property

    Private _IsSexRequired As Boolean
    Public Property IsSexRequired() As Boolean
        Get
            Return _IsSexRequired
        End Get
        Set(ByVal value As Boolean)
            _IsSexRequired = value
        End Set
    End Property
    Private _Sex As String
    Public Property Sex() As String
        Get
            Return _Sex
        End Get
        Set(ByVal value As String)
            _Sex = value
        End Set
    End Property
    Private _IsAgeRequired As Boolean
    Public Property IsAgeRequired() As Boolean
        Get

            Return _IsAgeRequired
        End Get
        Set(ByVal value As Boolean)
            _IsAgeRequired = value
        End Set
    End Property

    Private _DxAge As String
    Public Property DxAge() As String
        Get
            Return _DxAge
        End Get
        Set(ByVal value As String)
            _DxAge = value
        End Set
    End Property
    Private _PrimarySite As String
    Public Property PrimarySite() As String
        Get

            Return _PrimarySite
        End Get
        Set(ByVal value As String)
            _PrimarySite = value
        End Set
    End Property
    Private _Behavior As String
    Public Property Behavior() As String
        Get

            Return _Behavior
        End Get
        Set(ByVal value As String)
            _Behavior = value
        End Set
    End Property
    Private _AJCCVersion As String
    Public Property AJCCVersion() As String
        Get
            _AJCCVersion = _Stage.GetAJCCVersion()


            Return _AJCCVersion
        End Get
        Set(ByVal value As String)
            _AJCCVersion = value
        End Set
    End Property

    Private _Histology As String
    Public Property Histology() As String
        Get

            Return _Histology
        End Get
        Set(ByVal value As String)
            _Histology = value
        End Set
    End Property
    Private _AJCCError As TNM9_Staging.ErrorCode
    Public Property AJCCError() As TNM9_Staging.ErrorCode
        Get

            ' Reading this runs the tnm lookup and overwrites _AJCCID, and the error from that
            ' call is written to _AJCCError.
            _AJCCID = _Stage.GetSchemaID("tnm", _DxYear, _PrimarySite, _Histology, _Behavior, _Sex, _DxAge, _SchemaDiscriminator1, _SchemaDiscriminator2, _TNMEdition, _AJCCError)


            Return _AJCCError
        End Get
        Set(ByVal value As TNM9_Staging.ErrorCode)
            _AJCCError = value
        End Set
    End Property

    Private _NaaccrItem As String
    Public Property NaaccrItem() As String
        Get

            Return _NaaccrItem
        End Get
        Set(ByVal value As String)
            _NaaccrItem = value
        End Set
    End Property

    Private Property _AlgorithmType As String
    ''' <summary>
    ''' The value is stored lowercased so the "eod"/"tnm" comparisons elsewhere match any casing,
    ''' e.g. "EOD" becomes "eod". The constructor does not set it, so assign it before reading
    ''' AlgorithmType itself, TNMEdition or the discriminator tables, whose getters lowercase the
    ''' stored value.
    ''' </summary>
    Public Property AlgorithmType() As String
        Get
            _AlgorithmType = _AlgorithmType.ToLower()

            Return _AlgorithmType
        End Get
        Set(ByVal value As String)
            _AlgorithmType = value.ToLower
        End Set
    End Property


    Private Property _SchemaTable As SchemaTable


    ''' <summary>
    ''' Shared by SchemaTitle and the discriminator-table getters; each of them overwrites it with
    ''' its own lookup.
    ''' </summary>
    Dim _Schema As Schema
    Public Property SchemaTable() As SchemaTable
        Get

            ' Reading SchemaError re-runs the eod lookup. A non-zero result returns Nothing for
            ' every algorithm type, including "tnm".
            If Me.SchemaError = 0 Then
                ' NaaccrItem is text compared numerically, so only items 3926 and 3927 take this
                ' path. They try the eod schema first and fall back to the tnm schema when the eod
                ' one has no table for the item. The SchemaID and AJCCID reads here run their full
                ' getters, including the year gate and the discriminator prompt.
                If Me.NaaccrItem >= 3926 And Me.NaaccrItem <= 3927 Then

                    _SchemaTable = _Stage.GetTableByDataItem("eod", _TNMEdition, SchemaID, Me.NaaccrItem)

                    If IsNothing(_SchemaTable) Then
                        _SchemaTable = _Stage.GetTableByDataItem("tnm", _TNMEdition, AJCCID, Me.NaaccrItem)
                    End If

                ElseIf _AlgorithmType = "eod" Then

                    ' Refreshes the eod ID from the current case fields before the table lookup,
                    ' so the table matches the latest inputs.
                    _SchemaID = _Stage.GetSchemaID("eod", _DxYear, _PrimarySite, _Histology, _Behavior, _Sex, _DxAge, _SchemaDiscriminator1, _SchemaDiscriminator2, _TNMEdition, _SchemaError)

                    _Stage.GetSchema("eod", _TNMEdition, _SchemaIndex)

                    _SchemaTable = _Stage.GetTableByDataItem("eod", _TNMEdition, _SchemaID, Me.NaaccrItem)


                ElseIf _AlgorithmType = "tnm" Then

                    ' The tnm path keys its tables by _AJCCID and writes its result code to
                    ' _AJCCError. _SchemaError was checked only for the eod lookup above.
                    _AJCCID = _Stage.GetSchemaID("tnm", _DxYear, _PrimarySite, _Histology, _Behavior, _Sex, _DxAge, _SchemaDiscriminator1, _SchemaDiscriminator2, _TNMEdition, _AJCCError)

                    _Stage.GetSchema("tnm", _TNMEdition, _SchemaIndex)

                    _SchemaTable = _Stage.GetTableByDataItem("tnm", _TNMEdition, _AJCCID, Me.NaaccrItem)

                Else
                    _SchemaTable = Nothing
                End If

            Else
                _SchemaTable = Nothing
            End If

            Return _SchemaTable
        End Get
        Set(ByVal value As SchemaTable)
            _SchemaTable = value
        End Set
    End Property

    Private Property _SchemaID As String

    'cant do this here because of algorithm tnm and eod -- need to set per case 
    Public Property SchemaID() As String
        Get

            ' Worked case: DxYear "2019" enters this branch, while "2017" or "" falls to the else
            ' branch and the ID becomes "".
            If _DxYear <> "" AndAlso _DxYear >= 2018 Then
                'AJCC_Schema_eod_X_XXX.dll  < Baseversion
                'TNM_Getversion =  V9stage.dll   < libversion
                'Baseversion as DLL="AJCC_Schema_eod_X_XXX.dll"

                _AJCCVersion = _Stage.GetAJCCVersion()
                _SEERVersion = _Stage.GetSEERVersion()

                ' Versions load only while both strings are still empty, so this runs once per
                ' instance unless the version setters clear them again.
                If _libVersion = "" AndAlso _baseVersion = "" Then
                    _Stage.GetSchema("eod", _TNMEdition, _SchemaIndex)
                    _Stage.GetVersion(_libVersion, _baseVersion)
                    _DllVersion = _baseVersion
                End If

                _SchemaID = _Stage.GetSchemaID("eod", Me._DxYear, Me._PrimarySite, Me._Histology, Me._Behavior, Me._Sex, Me._DxAge, Me._SchemaDiscriminator1, Me._SchemaDiscriminator2, _TNMEdition, _SchemaError)

                ' Reading IsDiscriminatorRequired re-runs the eod lookup. If a discriminator is
                ' missing or unverified and the global g_bLoadingAbstract flag is off, the user is
                ' prompted and _SchemaID keeps the library's result. While an abstract is loading,
                ' the else branch runs instead.
                If Me.IsDiscriminatorRequired = True AndAlso Not g_bLoadingAbstract Then
                    MessageBox.Show("Discriminator is required to find schema" & vbCrLf & vbCrLf & "Please select a discriminator(s).", "Discriminator", MessageBoxButtons.OK)

                Else
                    ' Reading SchemaError repeats the eod lookup. Any non-zero code clears the ID,
                    ' including the discriminator codes that reach this branch while an abstract
                    ' is loading.
                    If Me.SchemaError = 0 Then

                    Else
                        _SchemaID = ""
                    End If

                End If
            Else
                _SchemaID = ""
            End If




            Return _SchemaID
        End Get
        Set(ByVal value As String)
            _SchemaID = value
        End Set
    End Property

    Private Property _AJCCID As String


    ''cant do this here because of algorithm tnm and eod -- need to set per case 
    'tnm: _AJCCID
    'eod: _SchemaID
    Public Property AJCCID() As String
        Get
            ' Uses the same year gate and one-time version load as SchemaID, but the lookup uses
            ' "tnm" and reports into _AJCCError, leaving _SchemaError untouched.
            If _DxYear <> "" AndAlso _DxYear >= 2018 Then
                _AJCCVersion = _Stage.GetAJCCVersion()
                _SEERVersion = _Stage.GetSEERVersion()

                If _libVersion = "" AndAlso _baseVersion = "" Then
                    _Stage.GetSchema("eod", _TNMEdition, _SchemaIndex)
                    _Stage.GetVersion(_libVersion, _baseVersion)
                    _DllVersion = _baseVersion
                End If

                _AJCCID = _Stage.GetSchemaID("tnm", Me._DxYear, Me._PrimarySite, Me._Histology, Me._Behavior, Me._Sex, Me._DxAge, Me._SchemaDiscriminator1, Me._SchemaDiscriminator2, _TNMEdition, _AJCCError)

                ' Result codes 0 and 16 keep the tnm ID and any other code clears it, while
                ' _AJCCError keeps the code for callers to read.
                If Not (_AJCCError = 0 Or _AJCCError = 16) Then
                    _AJCCID = ""
                End If
            Else
                _AJCCID = ""
            End If

            Return _AJCCID
        End Get
        Set(ByVal value As String)
            _AJCCID = value
        End Set
    End Property


    Private _SchemaError As TNM9_Staging.ErrorCode
    Public Property SchemaError() As TNM9_Staging.ErrorCode
        Get

            ' Every read re-runs the eod lookup, so the code always matches the current case
            ' fields and a value set here is overwritten on the next read. The lookup also
            ' refreshes _SchemaID without the year gate that SchemaID applies.
            _SchemaID = _Stage.GetSchemaID("eod", Me._DxYear, Me._PrimarySite, Me._Histology, Me._Behavior, Me._Sex, Me._DxAge, Me._SchemaDiscriminator1, Me._SchemaDiscriminator2, _TNMEdition, _SchemaError)

            Return _SchemaError
        End Get
        Set(ByVal value As TNM9_Staging.ErrorCode)
            _SchemaError = value
        End Set
    End Property

    Private _IsDiscriminatorRequired As Boolean
    Public Property IsDiscriminatorRequired() As Boolean
        Get
            _SchemaID = _Stage.GetSchemaID("eod", Me._DxYear, Me._PrimarySite, Me._Histology, Me._Behavior, Me._Sex, Me._DxAge, Me._SchemaDiscriminator1, Me._SchemaDiscriminator2, _TNMEdition, _SchemaError)

            ' Only the four discriminator codes answer True and any other failure answers False.
            ' On success the stored flag is returned, which is False from the constructor unless
            ' set.
            If Not Me.SchemaError = ErrorCode.Success Then

                If _SchemaError = ErrorCode.eErrVerifySchemaDisc1 Or _SchemaError = ErrorCode.eErrVerifySchemaDisc2 Or _SchemaError = ErrorCode.eErrSchemaDisc1Missing Or _SchemaError = ErrorCode.eErrSchemaDisc2Missing Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return _IsDiscriminatorRequired
            End If
        End Get
        Set(ByVal value As Boolean)
            _IsDiscriminatorRequired = value
        End Set
    End Property

    Private _SchemaDiscriminator1 As String
    Public Property SchemaDiscriminator1() As String
        Get

            Return _SchemaDiscriminator1
        End Get

        Set(ByVal value As String)
            _SchemaDiscriminator1 = value
        End Set
    End Property
    Private _SchemaDiscriminator2 As String
    Public Property SchemaDiscriminator2() As String
        Get

            Return _SchemaDiscriminator2
        End Get
        Set(ByVal value As String)
            _SchemaDiscriminator2 = value
        End Set
    End Property
    Private _SchemaDiscriminator3 As String
    Public Property SchemaDiscriminator3() As String
        Get

            Return _SchemaDiscriminator3
        End Get
        Set(ByVal value As String)
            _SchemaDiscriminator3 = value
        End Set
    End Property
    Private _SchemaDiscriminator As Schema
    Public Property SchemaDiscriminator() As Schema
        Get
            ' Always resolves through the eod algorithm, whatever AlgorithmType holds.
            _SchemaID = _Stage.GetSchemaID("eod", Me._DxYear, Me._PrimarySite, Me._Histology, Me._Behavior, Me._Sex, Me._DxAge, Me._SchemaDiscriminator1, Me._SchemaDiscriminator2, _TNMEdition, _SchemaError)
            _SchemaDiscriminator = _Stage.GetSchemaByID("eod", _TNMEdition, _SchemaID)
            ' A schema is returned on Success, and also when discriminator 1 is missing or still
            ' needs verifying, so the user can pick from it. Every other result gives Nothing.
            If (Me.SchemaError = TNM9_Staging.ErrorCode.Success Or _SchemaError = TNM9_Staging.ErrorCode.eErrVerifySchemaDisc1 Or _SchemaError = TNM9_Staging.ErrorCode.eErrSchemaDisc1Missing) Then
                _SchemaDiscriminator = _Stage.GetSchemaByID("eod", _TNMEdition, _SchemaID)
            Else
                _SchemaDiscriminator = Nothing

            End If
            Return _SchemaDiscriminator
        End Get
        Set(ByVal value As Schema)
            _SchemaDiscriminator = value
        End Set
    End Property
    Private _SchemaDiscriminatorTable1 As SchemaTable
    Public Property SchemaDiscriminatorTable1() As SchemaTable
        Get

            ' Unlike SchemaDiscriminator, this uses AlgorithmType for both lookups. Reading
            ' TNMEdition on the next line runs that getter's own ID refresh first.
            _SchemaID = _Stage.GetSchemaID(AlgorithmType, Me._DxYear, Me._PrimarySite, Me._Histology, Me._Behavior, Me._Sex, Me._DxAge, Me._SchemaDiscriminator1, Me._SchemaDiscriminator2, _TNMEdition, _SchemaError)
            _Schema = _Stage.GetSchemaByID(AlgorithmType, TNMEdition, _SchemaID)

            ' The stored table changes only when the lookup reports one of the four discriminator
            ' codes. On success or any other error, the previous value, or one assigned through
            ' the setter, is returned unchanged.
            If _SchemaError = TNM9_Staging.ErrorCode.eErrVerifySchemaDisc1 _
                    Or _SchemaError = TNM9_Staging.ErrorCode.eErrVerifySchemaDisc2 _
                    Or _SchemaError = TNM9_Staging.ErrorCode.eErrSchemaDisc1Missing _
                    Or _SchemaError = TNM9_Staging.ErrorCode.eErrSchemaDisc2Missing Then
                If _Schema IsNot Nothing Then
                    _SchemaDiscriminatorTable1 = _Schema.GetTableByDataItem(DataItem.SchemaDiscriminator1)

                Else
                    _SchemaDiscriminatorTable1 = Nothing
                End If


            End If

            Return _SchemaDiscriminatorTable1


        End Get
        Set(ByVal value As SchemaTable)
            _SchemaDiscriminatorTable1 = value
        End Set
    End Property

    Private _SchemaDiscriminatorTable2 As SchemaTable
    Public Property SchemaDiscriminatorTable2() As SchemaTable
        Get

            _SchemaID = _Stage.GetSchemaID(AlgorithmType, Me._DxYear, Me._PrimarySite, Me._Histology, Me._Behavior, Me._Sex, Me._DxAge, Me._SchemaDiscriminator1, Me._SchemaDiscriminator2, _TNMEdition, _SchemaError)
            _Schema = _Stage.GetSchemaByID(AlgorithmType, TNMEdition, _SchemaID)

            If _SchemaError = TNM9_Staging.ErrorCode.eErrVerifySchemaDisc1 _
                    Or _SchemaError = TNM9_Staging.ErrorCode.eErrVerifySchemaDisc2 _
                    Or _SchemaError = TNM9_Staging.ErrorCode.eErrSchemaDisc1Missing _
                    Or _SchemaError = TNM9_Staging.ErrorCode.eErrSchemaDisc2Missing Then
                If _Schema IsNot Nothing Then
                    ' Follows the same rule as table 1, reading the discriminator-2 data item from
                    ' the same schema.
                    _SchemaDiscriminatorTable2 = _Schema.GetTableByDataItem(DataItem.SchemaDiscriminator2)

                Else
                    _SchemaDiscriminatorTable2 = Nothing
                End If


            End If

            Return _SchemaDiscriminatorTable2

        End Get
        Set(ByVal value As SchemaTable)
            _SchemaDiscriminatorTable2 = value
        End Set
    End Property

    Private Property _SchemaIndex As Integer
    Public Property SchemaIndex() As Integer
        Get

            ' On a failed eod lookup the index becomes -1, the same value the constructor assigns.
            _SchemaID = _Stage.GetSchemaID("eod", Me._DxYear, Me._PrimarySite, Me._Histology, Me._Behavior, Me._Sex, Me._DxAge, Me._SchemaDiscriminator1, Me._SchemaDiscriminator2, _TNMEdition, _SchemaError)


            If _SchemaError = 0 Then

                ' _SchemaError is passed to the interop call as its error argument, in the same
                ' way GetSchemaID receives it.
                _SchemaIndex = CType(TNM9_Staging.TNM9_Interop.TNM_GetSchemaIndexBySchemaID("eod", _TNMEdition, _SchemaID, _SchemaError), Integer)

            Else
                _SchemaIndex = -1
            End If

            Return _SchemaIndex
        End Get
        Set(ByVal value As Integer)
            _SchemaIndex = value
        End Set
    End Property

    Private Property _SSDIField As List(Of DataItem)

    Public Property SSDIField() As List(Of DataItem)
        Get
            If _AlgorithmType = "eod" Then
                ' This branch reads through the public properties, which just return the stored
                ' fields here, so its lookup matches the one the SchemaError getter repeats.
                _SchemaID = _Stage.GetSchemaID("eod", Me.DxYear, Me.PrimarySite, Me.Histology, Me.Behavior, Me.Sex, Me.DxAge, Me.SchemaDiscriminator1, Me.SchemaDiscriminator2, _TNMEdition, _SchemaError)
                If SchemaError = 0 Then
                    _SSDIField = (_Stage.GetSSDIs("eod", _TNMEdition, _SchemaID))

                Else
                    _SSDIField = Nothing
                End If
            ElseIf _AlgorithmType = "tnm" Then
                ' These branches rely on the SchemaError getter to refresh _SchemaID from the eod
                ' lookup. Every branch fetches SSDIs for the eod schema, so the list does not
                ' depend on the algorithm type, and any non-zero code gives Nothing.
                If SchemaError = 0 Then
                    _SSDIField = (_Stage.GetSSDIs("eod", _TNMEdition, _SchemaID))
                Else
                    _SSDIField = Nothing
                End If
            Else
                If SchemaError = 0 Then
                    _SSDIField = (_Stage.GetSSDIs("eod", _TNMEdition, _SchemaID))
                Else
                    _SSDIField = Nothing
                End If

            End If

            Return _SSDIField
        End Get

        Set(ByVal value As List(Of DataItem))
            _SSDIField = value
        End Set


    End Property


    ''' <summary>
    ''' Every assignment goes through a plain setter, so no library lookup runs during construction.
    ''' AlgorithmType and NaaccrItem are left unset.
    ''' </summary>
    Public Sub New()

        Me.LibraryVersion = ""
        Me.BaseVersion = ""
        Me.DllVersion = ""
        Me.SEERVersion = ""
        Me.DxYear = ""
        Me.IsSexRequired = False
        Me.Sex = ""
        Me.IsAgeRequired = False
        Me.DxAge = ""
        Me.PrimarySite = ""
        Me.Behavior = ""
        Me.Histology = ""
        Me.AJCCID = ""
        Me.AJCCError = TNM9_Staging.ErrorCode.Success
        Me.SchemaID = ""
        Me.SchemaError = TNM9_Staging.ErrorCode.Success
        Me.IsDiscriminatorRequired = False
        Me.SchemaDiscriminator = Nothing
        Me.SchemaDiscriminator1 = ""
        Me.SchemaDiscriminator2 = ""
        Me.SchemaDiscriminator3 = ""
        Me.SchemaIndex = -1
        Me.TNMEdition = ""

    End Sub

End Class
