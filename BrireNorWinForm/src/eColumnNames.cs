namespace BrireNor.WinForm
{
    /// <summary>
    /// The tree grid's columns that the upgrade workers write (frmSoftwareUpgradeMain.UpdateSWUCell);
    /// the value is the column index (colProgressBar, colStatus, colError in Columns.AddRange order).
    /// </summary>
    public enum eColumnNames
    {
        Progress = 4,
        Status = 5,
        Error = 6
    }
}
