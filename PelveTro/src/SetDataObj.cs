namespace PelveTro
{
    /// <summary>
    /// One configuration value to set, identified by name, value and index; fixed once built.
    /// </summary>
    public class SetDataObj
    {
        // Mib name from web manual
        public string MibName { get; private set; }

        // Selected value (depends on actual mib type)
        public object Value { get; private set; }

        // Mib index (0==same as web user manual, 1==wireless span 1, 2==wireless span 2, etc.)
        public int Index { get; private set; }

        /// <summary>
        /// Index defaults to 0, so callers that omit it address the value as the web manual names
        /// it.
        /// </summary>
        public SetDataObj(string name, object value, int index = 0)
        {
            this.MibName = name;
            this.Value = value;
            this.Index = index;
        }
    }
}
