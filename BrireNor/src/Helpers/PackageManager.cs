using System;
using WmuxCommonCS;

namespace BrireNor.Helpers
{
	/// <summary>
	/// Indicates the enumeration of SWU statuses categories of meaning.
	/// </summary>
	public enum SwuStatusCategories
	{
		/// <summary>
		/// Not defined status category.
		/// </summary>
		NotDefinedCategory = 0,

		/// <summary>
		/// No error status category.
		/// </summary>
		NoErrorCategory = 1,

		/// <summary>
		/// Error status category.
		/// </summary>
		ErrorCategory = 2,

		/// <summary>
		/// Warning status category.
		/// </summary>
		WarningCategory = 3
	}
}

namespace BrireNor.UpgradeTools
{
	/// <summary>
	/// The package service provider.
	/// </summary>
	public interface IPackageServiceProvider
	{
		/// <summary>
		/// Gets or sets a value indicating whether this instance is busy.
		/// </summary>
		bool IsBusy { get; set; }

		/// <summary>
		/// Gets or sets the release description.
		/// </summary>
		/// <value>
		/// The release description.
		/// </value>
		string ReleaseDescription { get; set; }

		/// <summary>
		/// Gets or sets the available release.
		/// </summary>
		/// <value>
		/// The available release.
		/// </value>
		string AvailableRelease { get; set; }

		/// <summary>
		/// The product family the opened package is built for, which can be compared with the
		/// connected device.
		/// </summary>
		GlobalConsts.eProjectType PackageProjectType { get; }

		bool IsCpuTypeSupported {get; }

		bool IsWebIntSupported { get; }

		/// <summary>
		/// True when the package would install an older release than the device holds. It is meant
		/// to be read after the package has been opened and its properties updated.
		/// </summary>
		bool IsDowngrade { get; }

		/// <summary>
		/// True when the package would install a newer release than the device holds. IsDowngrade
		/// and IsUpgrade are separate flags, so both can be false when neither upgrade nor
		/// downgrade applies.
		/// </summary>
		bool IsUpgrade { get; }

		/// <summary>
		/// Opens the swu package. Start the loading of the swu selected file, Specifies actions that occur after the loading is over.
		/// </summary>
		/// <param name="packagePath">The package path.</param>
		/// <param name="callBack">The call back.</param>
		void OpenSwuPackage(string packagePath, Action<bool> callBack);

		/// <summary>
		/// Updates the SWU properties from XML.
		/// </summary>
		/// <returns>returns true if there is an available Upgrade/downgrade or false if not</returns>
		bool UpdateSwuPropertiesFromXml();
	}
}
