/*
 * Chooses the name of a neoadjuvant-therapy lookup table from a site code and a histology code.
 * Each candidate table has its own if block, which tests the site and histology against
 * comma-separated code lists through StringFunctions.ExistsInList. In those lists a hyphenated
 * item is an inclusive range and any other item is a single code. The blocks are separate ifs, not
 * else-ifs, so all of them are evaluated and the last one that matches decides the result. Block
 * order is therefore part of the rules, and the empty string comes back when nothing matches.
 */
namespace AbstractPlus.Neoadjuvant
{
    /// <summary>
    /// Holds no fields, so one instance can serve any number of lookups without calls affecting
    /// each other.
    /// </summary>
    public class NeoadjuvantLookup
    {
        /// <summary>
        /// Site and Histology must be non-null, because ExistsInList calls CompareTo and ToUpper on
        /// them; a null Site throws on the very first test. Codes are matched as text, not numbers:
        /// range bounds use string comparison, so values must be written in the same form as the
        /// lists, such as C402 for Site and 8140 for Histology. DxYear is accepted but never read,
        /// so every year gets the same table.
        /// </summary>
        public string getLookupTable(string Site, string Histology, int DxYear)
        {
            // Serves both as the starting value and as the no-match result: if no block below
            // matches, the caller receives this empty string and must treat it as no table.
            string tbl = string.Empty;

			#region Homemade if..then statements

			//Bone
			if ((StringFunctions.ExistsInList(Site, "C400-C403,C408-C411,C412,C413,C414,C418-C419")) &&
                        (StringFunctions.ExistsInList(Histology, "8000-8934,8940-9138,9141-9582,9700-9701")))
            {
                // The listed items cover C400-C403, C408-C414 and C418-C419, so C404-C407 and
                // C415-C417 fail the site test. Example: Site C402 with histology 9180 lies in
                // C400-C403 and 9141-9582, so tbl becomes Bone here, but a later block can still
                // replace it.
                tbl = "neoadjuvTherapyRxEffect_Bone";
            }


            //Breast
            if (((StringFunctions.ExistsInList(Site, "C500-C506,C508-C509")) &&
                        (StringFunctions.ExistsInList(Histology, "8000-8700,8982-8983,9700-9701")))
            ||

            ((StringFunctions.ExistsInList(Site, "C501-C506,C508-C509")) &&
                        (StringFunctions.ExistsInList(Histology, "8720-8790"))))
            {
                // Either of the two pairs is enough. The 8720-8790 histologies count only for
                // C501-C506 and C508-C509, so Site C500 with histology 8720 fails both pairs,
                // while C501 with 8720 matches the second pair.
                tbl = "neoadjuvTherapyRxEffect_Breast";
            }

            //CRESAP
            if (((StringFunctions.ExistsInList(Site, "C150-C159,C160-C169,C180-C189,C199,C209,C250-C259")) &&
                        (StringFunctions.ExistsInList(Histology, "8000-8149,8150-8154,8155-8156,8158,8160-8231,8240-8249,8250-8683,8690-8700,8720-8790,8971,9700-9701")))
            ||
            ((StringFunctions.ExistsInList(Site, "C210-C218")) &&
                        (StringFunctions.ExistsInList(Histology, "8000-8700,8720-8790,9700-9701"))))
            {
                // The first pair covers the listed C150-C259 site groups with a long histology
                // list, and the second gives C210-C218 a shorter list. Example: Site C160 with
                // histology 8971 matches the first pair here. Yet the Thymus_Soft_Tissue block at
                // the end also accepts C160 with 8971, because C160 is inside C160-C220 and 8971
                // is inside 8940-8990, so the final answer for that input is Thymus_Soft_Tissue.
                tbl = "neoadjuvTherapyRxEffect_CRESAP";
            }

            //Lung
            if ((StringFunctions.ExistsInList(Site, "C340-C349")) &&
                 (StringFunctions.ExistsInList(Histology, "8000-8700,8720-8790,8972,8980,9700-9701")))
            {
                // Applies only to C340-C349 with the listed histologies. Codes such as 8800 do not
                // match here: Site C341 with histology 8800 gets its table from the C340-C349 pair
                // of the Thymus_Soft_Tissue block instead.
                tbl = "neoadjuvTherapyRxEffect_Lung";
            }

            //Other

            if (((StringFunctions.ExistsInList(Site, "C000-C009,C019,C020-C069,C079,C080-C119,C129,C130-C148,C170-C179,C220-C221,C239," +
                                        "C240-C249,C260-C269,C300-C301,C310-C329,C339,C384,C390-C399,C422,C440-C449,C480," +
                                        "C510-C559,C571-C579,C589,C600-C609,C620-C639,C649,C659,C669,C670-C699,C700-C729,C739,C740-C809")) &&
                        (!StringFunctions.ExistsInList(Histology, "8710-8714,8800-8934,8935-8936,8940-9045,9054-9138,9141-9582,9590-9699,9700-9727,9731-9734,9735,9737-9738,9740-9742,9749," +
                                                        "9760-9820,9823,9826,9827,9831-9967,9975-9993"))))
            {
                // This is the only block whose histology test is negated: any listed site matches
                // unless the histology falls in the exclusion list, so an empty histology also
                // matches. Example: Site C649 with histology 8312 is inside the site list and
                // outside every excluded range, so tbl becomes Other here. Site C809 with 8140
                // also lands here first, but the Lymph_Heme_IllDefine block below replaces it.
                tbl = "neoadjuvTherapyRxEffect_Other";
            }

            //Ovary_FP_PP
            if ((StringFunctions.ExistsInList(Site, "C569,C570")) &&
                    (StringFunctions.ExistsInList(Histology, "8000-8700,8720-8790,8806,8810,8815,8822,8825,8890,8930-8931,8933,8935-8936,8950,8960,8980,9000,9050,9052,9060," +
                                                "9070-9071,9073,9080,9085,9090-9091,9100,9110,9700-9701")))
            {
                // Applies to sites C569 and C570 only, and the histology list adds specific single
                // codes beyond the 8000-8700 and 8720-8790 ranges.
                tbl = "neoadjuvTherapyRxEffect_Ovary_FP_PP";
            }

            // A second path to the same Ovary_FP_PP table, for C481, C482 and C488. Its histology
            // list is the first block's list without 8810, 8815, 8825, 8890 and 8935-8936. So C481
            // with 8810 skips this block and is later caught by the C480-C488 pair of
            // Thymus_Soft_Tissue. Both blocks assign the same name, so their order relative to
            // each other does not matter.
            if ((StringFunctions.ExistsInList(Site, "C481,C482,C488")) &&
                   (StringFunctions.ExistsInList(Histology, "8000-8700,8720-8790,8806,8822,8930-8931,8933,8950,8960,8980,9000,9050,9052,9060,9070-9071,9073,9080,9085,9090-9091,9100,9110,9700-9701")))
            {
                tbl = "neoadjuvTherapyRxEffect_Ovary_FP_PP";
            }
            //Prostate
            if ((StringFunctions.ExistsInList(Site, "C619")) &&
                   (StringFunctions.ExistsInList(Histology, "8000-8700,8720-8790,9700-9701")))
            {
                // The single site C619 is compared as one value, trimmed and case-insensitive,
                // rather than as a range.
                tbl = "neoadjuvTherapyRxEffect_Prostate";
            }

            //Lymph_Heme_IllDefine

            if (((StringFunctions.ExistsInList(Site, "C000-C440,C442-C689,C691-C694,C698-C699,C739-C749,C750,C754-C759,C760-C809")) &&
                (StringFunctions.ExistsInList(Histology, "9930")))
            ||

            ((StringFunctions.ExistsInList(Site, "C700-C729,C751-C753")) &&
                (StringFunctions.ExistsInList(Histology, "9591,9724,9727,9740-9742,9749,9762-9809,9811-9820,9831-9920,9930,9931-9993")))
            ||

            ((StringFunctions.ExistsInList(Site, "C000-C699,C739-C750,C754-C809")) &&
                (StringFunctions.ExistsInList(Histology, "9724,9727,9740-9742,9749,9751,9755-9759,9762-9809,9811-9820,9831-9920,9931-9993")))
            ||

            ((StringFunctions.ExistsInList(Site, "C000-C699,C700-C729,C739-C750,C751-C753,C754-C809")) &&
                (StringFunctions.ExistsInList(Histology, "9731,9732,9761")))
            ||

            ((StringFunctions.ExistsInList(Site, "C440,C442-C449,C510,C609,C632")) &&
                (StringFunctions.ExistsInList(Histology, "9590,9596,9597,9650-9663,9673-9679,9680,9687-9699,9702-9705,9708-9709,9712,9714-9717,9718-9719,9725,9726,9735,9737-9738")))
            ||

            ((StringFunctions.ExistsInList(Site, "C000-C002,C006,C440-C449,C510-C512,C518-C519,C600-C602,C608-C609,C632")) &&
                (StringFunctions.ExistsInList(Histology, "9700-9701")))
            ||

            ((StringFunctions.ExistsInList(Site, "C000-C440,C442-C689,C691-C694,C698-C699,C700-C729,C739-C750,C751-C753,C754-C809")) &&
                (StringFunctions.ExistsInList(Histology, "9591,9671,9734,9823,9826-9827")))
            ||

            ((StringFunctions.ExistsInList(Site, "C000-C424,C470-C509,C511-C608,C619-C631,C637-C689,C691-C694,C698-C699,C739-C749,C760-C809")) &&
                (StringFunctions.ExistsInList(Histology, "9590,9596-9663,9673-9699,9702-9719,9725-9726,9735,9737-9738")))
            ||

            ((StringFunctions.ExistsInList(Site, "C700-C729,C750-C759")) &&
                (StringFunctions.ExistsInList(Histology, "9590,9596-9663,9673-9679,9687-9698,9716-9719,9725-9726,9735,9737-9738")))
            ||

            ((StringFunctions.ExistsInList(Site, "C750,C754-C759")) &&
                (StringFunctions.ExistsInList(Histology, "9680,9699,9702-9715")))
            ||

            ((StringFunctions.ExistsInList(Site, "C441,C690,C695-C696")) &&
                (StringFunctions.ExistsInList(Histology, "9590-9699,9702-9719,9725-9726,9734-9738,9823,9826-9827,9930")))
            ||

            ((StringFunctions.ExistsInList(Site, "C420-C424,C760-C765,C767-C768,C770-C775,C778-C779")) &&
                (StringFunctions.ExistsInList(Histology, "8000-8700,8720-8790,9700-9701")))
            ||

            ((StringFunctions.ExistsInList(Site, "C809")) &&
                (StringFunctions.ExistsInList(Histology, "8000-8180,8191-8246,8248-8700,8720-8790,9700-9701"))))
            {
                // Matches if any one of the OR'd site/histology pairs matches, and several pairs
                // overlap. The C809 pair accepts codes from 8000 upward, so it overrides Other:
                // Site C809 with histology 8140 passes Other (C740-C809, with 8140 not excluded)
                // and then this C809 pair (8000-8180), ending as Lymph_Heme_IllDefine.
                tbl = "neoadjuvTherapyRxEffect_Lymph_Heme_IllDefine";
            }

            //Thymus_Soft_Tissue

            if (((StringFunctions.ExistsInList(Site, "C379")) &&
            (StringFunctions.ExistsInList(Histology, "8000-8700,8720-8790,9700-9701")))
            ||
            ((StringFunctions.ExistsInList(Site, "C380-C383,C388,C473,C475,C493-C495")) &&
            (StringFunctions.ExistsInList(Histology, "8000-8803,8810-8921,8932-8934,8940-8990,9000-9016,9030,9040-9043,9045-9138,9141-9230,9240-9580,9582,9700-9701")))
            ||
            ((StringFunctions.ExistsInList(Site, "C000-C539,C571-C699,C700-C729,C739-C750,C751-C753,C754-C809")) &&
            (StringFunctions.ExistsInList(Histology, "8935-8936")))
            ||
            ((StringFunctions.ExistsInList(Site, "C151-C152,C154-C155,C159,C160-C220,C239-C249,C260-C269,C339,C379,C600-C619,C630-C689")) &&
            (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8803,8810-8921,8932-8934,8940-8990,9000-9016,9030-9043,9045-9138,9141-9230,9240-9580,9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C221,C250-C259")) &&
            (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8803,8810-8921,8932-8934,8940-8970,8972-8990,9000-9016,9030-9043,9045-9138,9141-9230,9240-9580,9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C340-C349")) &&
            (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8803,8810-8921,8932-8934,8940-8971,8973-8975,8981-8990,9000-9016,9030-9043,9045,9054-9138,9141-9230,9240-9580,9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C471-C476,C478-C479,C491-C496,C498-C499")) &&
            (StringFunctions.ExistsInList(Histology, "8000-8803,8810-8921,8932-8934,8940-8990,9000-9016,9030-9043,9045-9138,9141-9230,9240-9580,9582,9700-9701")))
            ||
            ((StringFunctions.ExistsInList(Site, "C510-C519")) &&
             (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8803,8810-8921,8932-8934,8940-8990,9000-9016,9030-9043,9045-9070,9072-9138,9141-9230,9240-9580,9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C529")) &&
            (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8803,8810-8921,8932,8934,8940-8975,8981-8990,9000-9016,9030-9043,9045-9070,9072-9105,9120-9138,9141-9230,9240-9580,9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C530-C559")) &&
            (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8803,8810-8921,8932,8934,8940-8975,8981-8990,9000-9016,9030-9043,9045-9105,9120-9138,9141-9230,9240-9580,9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C589")) &&
            (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8803,8810-8921,8932-8934,8940-8990,9000-9016,9030-9043,9045-9091,9110-9138,9141-9230,9240-9580,9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C620-C629")) &&
             (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8803,8810-8921,8932-8934,8940-8990,9000-9016,9030-9043,9045-9060,9062-9063,9072-9073,9082-9083," +
                                           "9086-9091,9102-9103,9110-9138,9141-9230,9240-9580,9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C000-C002,C003-C005,C006,C008-C009,C020-C023,C028-C050,C058-C069")) &&
             (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8803,8810-8905,8912,8921,8932-8934,8941-8981,8983-8990,9000-9016,9030-9043,9045-9110,9121-9138,9141-9230,9240-9580,9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C019,C024,C051-C052,C090-C148,C150,C153,C158,C301,C312-C329,C739,C750,C754-C759")) &&
             (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8803,8810-8905,8912,8921,8932-8934,8940-8990,9000-9016,9030-9043,9045-9110,9121-9138,9141-9230,9240-9580,9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C079-C089")) &&
             (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8803,8810-8905,8912,8921,8932-8934,8940,8950-8973,8975,8981,8983-8990,9000-9016,9030-9043,9045-9110,9121-9138,9141-9230,9240-9580,9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C300,C310-C311")) &&
             (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8803,8810-8905,8912,8921,8932-8934,8940,8950-8981,8983-8990,9000-9016,9030-9043,9045-9110,9121-9138,9141-9230,9240-9580,9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C470,C490")) &&
             (StringFunctions.ExistsInList(Histology, "8000-8803,8810-8905,8912,8921,8932-8934,8940-8990,9000-9016,9030-9043,9045-9110,9121-9138,9141-9230,9240-9580,9582,9700-9701")))
            ||
            ((StringFunctions.ExistsInList(Site, "C722,C724-C725,C751-C753")) &&
             (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8803,8810-8898,8901-8905,8912,8921,8932-8934,8940-8990,9000-9016,9030-9043,9045-9063," +
                                           "9065,9072-9073,9081-9083,9086-9091,9101-9110,9121-9138,9141-9213,9221-9230,9240-9361,9363-9373,9540-9580,9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C000-C148,C150,C153,C158,C300-C329,C470,C490,C739,C750,C754-C759")) &&
             (StringFunctions.ExistsInList(Histology, "8804-8806,8910,8920,8930-8931,8991-8992,9020,9044,9120,9231,9581")))
            ||
            ((StringFunctions.ExistsInList(Site, "C151-C152,C154-C155,C159,C160-C269,C339-C388,C471-C479,C491-C499,C500-C509,C529,C589-C689")) &&
             (StringFunctions.ExistsInList(Histology, "8804-8806,8930-8931,8991-8992,9020,9044,9231,9581")))
            ||
            ((StringFunctions.ExistsInList(Site, "C390,C398-C399,C420-C424")) &&
             (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8934,8940-9138,9141-9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C440,C442-C449")) &&
             (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8934,8941-8981,8983-9138,9141-9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C441")) &&
             (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8934,8950-8975,8981-9138,9141-9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C480-C488")) &&
             (StringFunctions.ExistsInList(Histology, "8803-8804,8810-8821,8823-8921,8932,8934,8940-8949,8951-8959,8961-8979,8981-8992,9001-9020,9030,9040-9049," +
                                           "9053-9059,9061-9069,9074-9079,9081-9084,9086-9089,9092-9099,9101-9109,9111-9231,9240-9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C510-C519")) &&
             (StringFunctions.ExistsInList(Histology, "8804-8806,8930-8931,8991-8992,9044,9231,9581")))
            ||
            ((StringFunctions.ExistsInList(Site, "C530-C559")) &&
             (StringFunctions.ExistsInList(Histology, "8804,8806,8930-8931,8991-8992,9020,9044,9231")))
            ||
            ((StringFunctions.ExistsInList(Site, "C569,C570")) &&
             (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8805,8811-8814,8816-8818,8820-8821,8823-8824,8826-8881,8891-8921,8932,8934,8940-8941,8951-8959," +
                                           "8963-8975,8981-8992,9010-9045,9051,9053-9055,9061-9065,9072,9081-9084,9086,9101-9105,9120-9138,9141-9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C571-C579")) &&
             (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8934,8940-9138,9141-9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C690-C696,C698-C699")) &&
             (StringFunctions.ExistsInList(Histology, "8930-8931,8991-8992,9020,9180,9231")))
            ||
            ((StringFunctions.ExistsInList(Site, "C700-C721")) &&
             (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8801,8803-8806,8811-8814,8816-8818,8820-8842,8851-8881,8891-8898,8901-8934,8940-9063,9065," +
                                           "9072-9073,9081-9083,9086-9091,9110,9121-9132,9135-9138,9141-9175,9181-9213,9221-9361,9363,9365-9373,9541-9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C728-C729")) &&
             (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8805,8811-8814,8816-8818,8820-8821,8823-8824,8826-8881,8891-8921,8932,8934,8940-8941,8951-8959," +
                                           "8963-8975,8981-8992,9010-9045,9051,9053-9055,9061-9065,9072,9081-9084,9086,9101-9105,9120-9138,9141-9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C722,C724-C725,C751-C753")) &&
             (StringFunctions.ExistsInList(Histology, "8804-8806,8910,8920,8930-8931,8991-8992,9020,9044,9231,9581")))
            ||
            ((StringFunctions.ExistsInList(Site, "C723")) &&
             (StringFunctions.ExistsInList(Histology, "8930-8931,8991-8992,9020,9231")))
            ||
            ((StringFunctions.ExistsInList(Site, "C740-C749,C761-C765,C767-C768,C770-C775,C778-C779,C809")) &&
             (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8934,8940-9138,9141-9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C760")) &&
             (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8934,8940,8941,8950-9138,9141-9582")))
            ||
            ((StringFunctions.ExistsInList(Site, "C500-C506,C508-C509")) &&
             (StringFunctions.ExistsInList(Histology, "8710-8714,8800-8803,8810-8921,8932-8934,8940-8981,8990,9000-9016,9030-9043,9045-9138,9141-9230,9240-9580,9582"))))
            {
                // This is the last block, so any match here replaces whatever an earlier block
                // chose. Example: Site C160 with histology 8971 first becomes CRESAP, then matches
                // the pair containing C160-C220 with 8940-8990 here, and ends as
                // Thymus_Soft_Tissue. Site C500 with 8800 misses Breast, whose range is 8000-8700,
                // and is caught here by the final C500-C506 pair.
                tbl = "neoadjuvTherapyRxEffect_Thymus_Soft_Tissue";
            }

            // Returns the last matched name, or the empty starting value when no block matched;
            // unknown codes raise no exception.
            return tbl;
			#endregion
		}
	}
}
