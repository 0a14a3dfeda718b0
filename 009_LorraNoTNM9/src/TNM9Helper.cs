/*
 * Reads schema lists and version strings through one TNM9_Stage instance, logging and then
 * rethrowing any exception. GetSchemas uses the tnmEdition field as the edition for each query.
 */
using AbstractPlus.Logger;
using System;
using System.Collections.Generic;
using TNM9_Staging;

namespace AbstractPlus.TNM9
{
    public class TNM9Helper
    {
        TNM9_Stage stageObject = new TNM9_Stage();

        /// <summary>
        /// Passed as the edition to both stage calls in GetSchemas.
        /// </summary>
        private string tnmEdition;

        public List<Schema> GetSchemas(string algorithm)
        {
            List<Schema> schemaList = new List<Schema>();

            try
            {
                int SchemaCount =
                    this.stageObject.NumSchemas(algorithm, this.tnmEdition);

                // s is the stage's schema index, running from 0 to SchemaCount - 1.
                for (int s = 0; s < SchemaCount; s++)
                {
                    Schema schemaObj = this.stageObject.GetSchema(algorithm, this.tnmEdition, s);

                    // Null schemas are dropped, so list positions can differ from the stage's
                    // schema indexes.
                    if (schemaObj != null)
                        schemaList.Add(schemaObj);
                }

                return schemaList;
            }
            catch (Exception exc)
            {
                Log.Write("LorraNo.TNM9\\TNM9Helper.GetSchemas", exc.Message, true);
                throw exc;
            }
        }

        public AjccVersion GetAJCCAPIVersion()
        {
            AjccVersion ajccObj;

            ajccObj = new AjccVersion();

            try
            {
                string AJCCCancerSurvAPIVersionCurrent, AJCCCancerSurvPathwayAPIVersionCurrent;
                // GetVersion yields two strings, but only the second is stored.
                stageObject.GetVersion(out AJCCCancerSurvAPIVersionCurrent, out AJCCCancerSurvPathwayAPIVersionCurrent);

                ajccObj.AJCCApiVersionBase = stageObject.GetAJCCVersion();
                // The SEER version from the stage is recorded as the schema-ID version.
                ajccObj.SchemaIdVersionCurrent = stageObject.GetSEERVersion();
                ajccObj.AJCCCancerSurvApiVersionCurrent = AJCCCancerSurvPathwayAPIVersionCurrent;

                return ajccObj;
            }
            catch (Exception exc)
            {
                Log.Write("LorraNo.TNM9\\TNM9Helper.GetAJCCAPIVersion", exc.Message, true);
                throw exc;
            }
        }
    }
}
