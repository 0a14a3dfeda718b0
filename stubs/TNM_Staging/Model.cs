// Stand-in for the data model of the TNM 7th edition staging library TNM_Staging (Datacard,
// TNMSchema, TNMTable, TNMTableColumn, TNMTableRow, TNMTableRole, TableInfo, DataElement,
// ErrorCode), with the members AbstractPlus uses.
using System.Collections.Generic;

namespace TNM_Staging
{
    public enum ErrorCode
    {
        Error = -1,
        Success = 0, OK = 0, NoError = 0, NONE = 0,
        DISCRIMINATOR_INFO_MISSING = 1,
        SITE_HISTOLOGY_IS_NOT_STAGED = 2,
        TNM7_Err_NoSiteForBasicSchema = 3,
        TNM7_Err_NoHistForBasicSchema = 4,
        NoSiteStageSchema = 5,
        NoHistStageSchema = 6,
        SchemaNotFound = 7,
        NoValue = 8,
        NoDiseaseSite = 9,
        NoSchemaTypeSelected = 10,
        NoDefaultTFound = 11,
        NoDefaultNFound = 12,
        NoDefaultMFound = 13,
        NoDefaultSFound = 14,
        NoDefaultDiffFound = 15,
        NoDataInSourceTable = 16,
        NoMappingFound = 17,
        NoValidMapping = 18,
        MSDNotFound = 19,
        MSDBad = 20,
        NoMIP = 21,
        NoPlaceOfReg = 22,
        NoGradeBeforeTreat = 23,
        NoExtension = 24,
        NoEStrogen = 25,
        NoProgesterone = 26,
        NoHER2 = 27,
        NoLymphovascularInvasion = 28,
        NoMeldowsGrade = 29,
        NoPatternOfSpread = 30,
        NoRecurrenceTiming = 31,
        NoPrefix = 32,
        NoEncodedSite = 33,
        NoEncodedHistology = 34,
        NoHistologyFound = 35,
        NoSiteInMapFind = 36,
        NoCribCodeFound = 37,
        NoSiteSpecificFactor = 38,
        NoStageFound = 39,
        NoStageGroup = 40,
        NoT_MP_TypeStaged = 41,
        NoST_MP_TypeStaged = 42,
        HS_09999 = 43
    }

    /// <summary>The data items of a case; SiteSpecificFactor1 to 25 follow each other.</summary>
    public enum DataElement
    {
        PrimarySite = 1, Histology, DiagnosisYear, Behavior, Grade, Sex, Age,
        ClinicalT, ClinicalN, ClinicalM, ClinicalStage,
        PathologicT, PathologicN, PathologicM, PathologicStage,
        ClinicalDescriptor, PathologicDescriptor,
        SiteSpecificFactor1 = 101, SiteSpecificFactor2, SiteSpecificFactor3, SiteSpecificFactor4,
        SiteSpecificFactor5, SiteSpecificFactor6, SiteSpecificFactor7, SiteSpecificFactor8,
        SiteSpecificFactor9, SiteSpecificFactor10, SiteSpecificFactor11, SiteSpecificFactor12,
        SiteSpecificFactor13, SiteSpecificFactor14, SiteSpecificFactor15, SiteSpecificFactor16,
        SiteSpecificFactor17, SiteSpecificFactor18, SiteSpecificFactor19, SiteSpecificFactor20,
        SiteSpecificFactor21, SiteSpecificFactor22, SiteSpecificFactor23, SiteSpecificFactor24,
        SiteSpecificFactor25
    }

    /// <summary>The role of a schema's table; each has the number of the data element it codes.</summary>
    public enum TNMTableRole
    {
        ClinicalTstage = DataElement.ClinicalT,
        ClinicalNstage = DataElement.ClinicalN,
        ClinicalMstage = DataElement.ClinicalM,
        ClinicalStage = DataElement.ClinicalStage,
        PathologicTstage = DataElement.PathologicT,
        PathologicNstage = DataElement.PathologicN,
        PathologicMstage = DataElement.PathologicM,
        PathologicStage = DataElement.PathologicStage
    }

    public class Datacard
    {
        public string site = "", histology = "", behavior = "", grade = "", sex = "", age = "", diagnosis_year = "";
        public string ssf1 = "", ssf2 = "", ssf3 = "", ssf4 = "", ssf5 = "", ssf6 = "", ssf7 = "", ssf8 = "", ssf9 = "",
            ssf10 = "", ssf11 = "", ssf12 = "", ssf13 = "", ssf14 = "", ssf15 = "", ssf16 = "", ssf17 = "", ssf18 = "",
            ssf19 = "", ssf20 = "", ssf21 = "", ssf22 = "", ssf23 = "", ssf24 = "", ssf25 = "";
        public string clinical_T = "", clinical_N = "", clinical_M = "", clinical_stage = "";
        public string path_T = "", path_N = "", path_M = "", path_stage = "";
        public string tnm_clin_descriptor = "", tnm_path_descriptor = "";
        public string derived_clinical_stage = "", derived_path_stage = "";

        /// <summary>The card's value of a data element.</summary>
        public string Value(DataElement e)
        {
            switch (e)
            {
                case DataElement.PrimarySite: return site;
                case DataElement.Histology: return histology;
                case DataElement.DiagnosisYear: return diagnosis_year;
                case DataElement.Behavior: return behavior;
                case DataElement.Grade: return grade;
                case DataElement.Sex: return sex;
                case DataElement.Age: return age;
                case DataElement.ClinicalT: return clinical_T;
                case DataElement.ClinicalN: return clinical_N;
                case DataElement.ClinicalM: return clinical_M;
                case DataElement.ClinicalStage: return clinical_stage;
                case DataElement.PathologicT: return path_T;
                case DataElement.PathologicN: return path_N;
                case DataElement.PathologicM: return path_M;
                case DataElement.PathologicStage: return path_stage;
                case DataElement.ClinicalDescriptor: return tnm_clin_descriptor;
                case DataElement.PathologicDescriptor: return tnm_path_descriptor;
            }
            int ssf = e - DataElement.SiteSpecificFactor1 + 1;
            if (ssf < 1 || ssf > 25) return "";
            return (string)typeof(Datacard).GetField("ssf" + ssf).GetValue(this);
        }
    }

    public class TableInfo
    {
        public int naaccrItemNumber;
        public DataElement dataElement;
    }

    public class TNMTableColumn
    {
        public string Title { get; set; } = "";
        public string ColumnName { get; set; } = "";
        public bool IsDescription { get; set; }
    }

    public class TNMTableRow
    {
        public List<string> Codes { get; set; } = new List<string>();
    }

    public class TNMTable
    {
        public string Title { get; set; } = "";
        public string Subtitle { get; set; } = "";
        public DataElement DataElement { get; set; }
        public List<TNMTableColumn> Columns { get; } = new List<TNMTableColumn>();
        public List<TNMTableRow> Rows { get; } = new List<TNMTableRow>();

        public TNMTableRow AddRow()
        {
            var row = new TNMTableRow();
            Rows.Add(row);
            return row;
        }
    }

    public class TNMSchema
    {
        public int SchemaNumber { get; set; }
        public string Title { get; set; } = "";
        public List<TNMTable> Tables { get; } = new List<TNMTable>();
    }
}
