/*
 * Bridges ERCBase and the repository interfaces to four abstract hooks: Validate, Process, Delete
 * and get_Default forward to GetValidate, PerformProcess, PerformDelete and GetDefault. Property
 * values and dirty flags sit in two dictionaries filled through set_Value and set_Dirty.
 * Subclasses read them with get_Value and the dirty indexer, so both must be filled before Process
 * or Delete runs. Validation messages build up per property in a dictionary created on the first
 * error, and get_ValidationError reads them back.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Exact.Repository;
using Exact.Core;

namespace BribeNo.Repository
{
    public abstract class EasyErcBase : ERCBase, IErcProp, IErcPropDirty, IErcDefault, IErcValidate, IErcProcess, IErcDelete
    {
        /// <summary>
        /// An unknown key reads as null, so an absent property and one set to null look the same to
        /// get_Value.
        /// </summary>
        private Dictionary<string, object> mProps;

        /// <summary>
        /// Flags are stored as object and read back through Convert.ToBoolean.
        /// </summary>
        private Dictionary<string, object> mDirtyProps;

        /// <summary>
        /// Stays null until the first error; get_ValidationError checks for that.
        /// </summary>
        private Dictionary<string, List<string>> mValidationErrors;

        #region Abstract Methods

        public abstract object GetDefault(string PropName);

        public abstract bool GetValidate(string PropName);

        public abstract void PerformProcess(EREditMode EditMode);

        public abstract void PerformDelete();

        #endregion

        protected EasyErcBase()
        {
            mProps = new Dictionary<string, object>();
            mDirtyProps = new Dictionary<string, object>();
            mValidationErrors = null;
        }

        /// <summary>
        /// Subclasses test dirty flags as this["Name"]; a name never passed to set_Dirty reads as
        /// false.
        /// </summary>
        [System.Runtime.CompilerServices.IndexerName("PropIsDirty")]
        protected bool this[string PropName]
        {
            get
            {
                return mDirtyProps.ContainsKey(PropName) ? Convert.ToBoolean(mDirtyProps[PropName]) : false;
            }
        }
        public object get_Value(string PropName)
        {
            return mProps.ContainsKey(PropName) ? mProps[PropName] : null;
        }

        public void set_Value(string PropName, object value)
        {
            // Adds the key if missing or overwrites it, so repeated calls never throw on
            // duplicates.
            if (mProps.ContainsKey(PropName))
                mProps[PropName] = value;
            else
                mProps.Add(PropName, value);
        }

        public void set_Dirty(string PropName, bool value)
        {
            if (mDirtyProps.ContainsKey(PropName))
                mDirtyProps[PropName] = value;
            else
                mDirtyProps.Add(PropName, value);
        }

        public object get_Default(string PropName)
        {
            return GetDefault(PropName);
        }

        /// <summary>
        /// The same message is never stored twice. With the default true, earlier messages for the
        /// property are dropped first: calling with "A" then "B" leaves only "B", while passing
        /// false the second time leaves "A" and "B".
        /// </summary>
        protected bool AddValidationError(string PropName, string Msg, bool ClearExistingPropertyMsg = true)
        {
            if (mValidationErrors == null)
                mValidationErrors = new Dictionary<string, List<string>>();

            // ClearExisting needs to be set to false when calling more than once from within a single validation routine.
            if (ClearExistingPropertyMsg == true)
            {
                if (mValidationErrors.ContainsKey(PropName))
                {
                    mValidationErrors.Remove(PropName);
                }
            }

            if (mValidationErrors.ContainsKey(PropName))
            {
                if (mValidationErrors[PropName].Contains(Msg) == false)
                {
                    mValidationErrors[PropName].Add(Msg);
                }
            }
            else
            {
                var lst = new List<string>();
                lst.Add(Msg);
                mValidationErrors.Add(PropName, lst);
            }
            // Always false, so a validation routine can return this call directly as its failure
            // result.
            return false;
        }

        /// <summary>
        /// Joins the property's messages with CRLF: for example, "A" and "B" give "A\r\nB". A
        /// property with no messages gives an empty string.
        /// </summary>
        public string get_ValidationError(string PropName)
        {
            if (mValidationErrors != null)
            {
                if (mValidationErrors.ContainsKey(PropName))
                {
                    string DisplayError = "";
                    foreach (var s in mValidationErrors[PropName])
                    {
                        if (DisplayError != "")
                            DisplayError += "\r\n";

                        DisplayError += s;
                    }
                    return DisplayError;
                }
            }
            return "";
        }

        public bool Validate(string PropName)
        {
            return GetValidate(PropName);
        }

        public void Process(EREditMode EditMode)
        {
            PerformProcess(EditMode);
        }

        public string RelationParameter
        {
            get { return m_relationValue; }
        }

        public void Delete()
        {
            PerformDelete();
        }
    }
}
