/*
 * Adds section rules to the base class hooks, using property values and dirty flags that the base
 * class keeps in dictionaries. Validation requires Script when SectionType is "S". Processing
 * recomputes display order through ScriptDisplayOrderQueries, based on whether the record is new
 * and which properties are dirty. Deleting first detaches child rows when SectionType is "T", then
 * removes the row by ID, then reorders the page if the section had a parent.
 */
using System;
using System.Linq;
using Exact.Repository;
using Exact.Core;
using Exact.Data;

using BribeNo.General;

namespace BribeNo.Repository
{
    public class BribeNoSection : EasyErcBase
    {
        public BribeNoSection()
        {
        }

        #region EasyErcBase Overrides

        /// <summary>
        /// No property gets a default, so get_Default in the base class returns null for every
        /// name.
        /// </summary>
        public override object GetDefault(string PropName)
        {
            return null;
        }

        /// <summary>
        /// Fails only when Script is unset and SectionType equals "S". Any other property name, or
        /// any other type, passes.
        /// </summary>
        public override bool GetValidate(string PropName)
        {
            if (PropName == "Script")
            {
                if (get_Value("Script") == null)
                {
                    if (Equals(get_Value("SectionType"), "S"))
                    {
                        // AddValidationError records the message and returns false, so this
                        // reports a failed validation.
                        return AddValidationError(PropName, term.ConstructTerm("Mandatory") + ":Script");
                    }
                }
            }

            return true;
        }

        public override void PerformProcess(EREditMode EditMode)
        {
            // Only NewItem counts as new; every other edit mode takes the update path.
            ProcessDisplayOrder(EditMode == EREditMode.NewItem);
        }

        void ProcessDisplayOrder(bool IsNew)
        {
            // The query helpers take the environment by ref, so a local copy is passed; if they
            // reassign it, env itself is not changed.
            Exact.Core.Environment currentEnv = env;
            // Nothing runs unless the record is new or DisplayOrder or ParentSectionID is dirty.
            if(this["DisplayOrder"] || this["ParentSectionID"] || IsNew)
            {
                if(IsNew)
                {
                    if (get_Value("ParentSectionID") != null)
                    {
                        int displayOrderNo = ScriptDisplayOrderQueries.GetHighestDisplayOrder(ref currentEnv, get_Value("ParentSectionID").ToString());
                        // A result of 0 or below writes nothing. For example, a result of 3 saves
                        // 3 for this ID.
                        if (displayOrderNo > 0)
                        {
                            ScriptDisplayOrderQueries.SaveDisplayOrder(ref currentEnv, get_Value("ID").ToString(), displayOrderNo);
                        }
                    }
                }
                else
                {
                    // A new parent gets the same treatment as a new record: the value returned for
                    // the parent is saved when it is above 0.
                    if(get_Value("ParentSectionID") != null && this["ParentSectionID"])
                    {
                        int displayOrderNo = ScriptDisplayOrderQueries.GetHighestDisplayOrder(ref currentEnv, get_Value("ParentSectionID").ToString());
                        if (displayOrderNo > 0)
                        {
                            ScriptDisplayOrderQueries.SaveDisplayOrder(ref currentEnv, get_Value("ID").ToString(), displayOrderNo);
                        }
                    }
                    // A dirty DisplayOrder with no parent saves 0 for this ID.
                    if(get_Value("ParentSectionID") == null && this["DisplayOrder"])
                    {
                        ScriptDisplayOrderQueries.SaveDisplayOrder(ref currentEnv, get_Value("ID").ToString(),0);
                    }
                    // Runs on every non-new pass through this block; it needs PageID and ID to be
                    // set.
                    ScriptDisplayOrderQueries.UpdateDisplayOrderByPageID(ref currentEnv, get_Value("PageID").ToString(), get_Value("ID").ToString());
                }
            }
        }

        public override void PerformDelete()
        {
            // detach child sections from this section
            if(Equals(get_Value("SectionType"), "T"))
            {
                UpdateBuilder update = new UpdateBuilder(conn);
                update.Table = "BribeNoSections";
                update.AppendSetValue("ParentSectionID", null);
                update.AppendWhereParameter("ParentSectionID");
                conn.Exec(update,get_Value("ID"), EDLQueryOptions.CacheOptimizeOnPKWithParam);
            } 
            // delete the section
            DeleteBuilder delete = new DeleteBuilder(conn);
            delete.Table = "BribeNoSections";
            delete.AppendWhereParameter("ID");
            conn.Exec(delete, get_Value("ID"), EDLQueryOptions.CacheOptimizeOnPKWithParam);

            // update old display order
            if (get_Value("ParentSectionID") != null)
            {
                Exact.Core.Environment currentEnv = env;
                ScriptDisplayOrderQueries.UpdateDisplayOrderByPageID(ref currentEnv, get_Value("PageID").ToString(), get_Value("ID").ToString());
            }

        }
        #endregion
    }
}
