/*
 * Read-only ATPC view: support flag, status, whether the required rate was reached, lowered dB
 * count and raw text.
 */
namespace WmuxDALIntefaces
{
    public interface IAtpcHsu : LogoFX.Data.IModel
    {
        #region Properities

        bool Supported { get; }

        AtpcStatuses Status { get; }

        bool RequiredRateAchieved { get; }

        int NumberOfLoweredDbs { get; }

        string RowData { get; }

        #endregion Properities
    }
}
