/*
 * Holds one MIB object reference, identified by numeric key or by name, with an index and an
 * optional typed value. BuildAttribute turns the name, index and value into a pipe-separated
 * attribute string, and leaves the value out when Value is null.
 */
using System;

using WmuxCommonCS;

namespace WmuxDALCommon
{
    /// <summary>
    /// this class represents a general Mib Object Item.
    /// </summary>
    public class CObjItem
    {
        public int Key
        {
            get;
            private set;
        }
        /// <summary>
        /// The only member with a public setter, so an item built by numeric key can be given a
        /// name afterwards.
        /// </summary>
        public string MibObjectId
        {
            get;
            set;
        }
        public Type ValueType
        {
            get;
            private set;
        }
        public string MibIndex
        {
            get;
            private set;
        }
        public object Value
        {
            get;
            private set;
        }

        #region c'tors
        /// <summary>
        /// Numeric-key form: MibObjectId is set to empty, so BuildAttribute yields an empty string
        /// until MibObjectId is assigned.
        /// </summary>
        public CObjItem(int key, Type type, object value, string index)
        {
            try
            {
                Key = key;
                ValueType = type;
                Value = value;
                MibObjectId = String.Empty;
                MibIndex = index;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Name form: Key keeps its default of 0.
        /// </summary>
        public CObjItem(string mibName, Type type, object value, string index)
        {
            try
            {
                ValueType = type;
                Value = value;
                MibObjectId = mibName;
                MibIndex = index;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Name and index only. ValueType and Value stay null, so BuildAttribute leaves out the
        /// value part even for a set.
        /// </summary>
        public CObjItem(string mibName, string index)
        {
            try
            {
                MibObjectId = mibName;
                MibIndex = index;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        #endregion
    }
}
