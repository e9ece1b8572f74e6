/*
 * Backs up mobility settings passed in as a model and restores them by handing them to a
 * MobilitySettingsService, which registers them with the device. Restore turns the bool result
 * into a response. A missing device, an empty backup or a backup without mobility settings is
 * reported as failure.
 */
using System.Collections.Generic;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
	[System.Runtime.Serialization.DataContract(Name = "MobilityConfiguration", Namespace = "")]
	public class MobilityConfigurationFeature: FeatureBase5K
	{
		/// <summary>
		/// Created on first use in UploadMobileSettings and reused for later models and later
		/// restores.
		/// </summary>
		private IMobilitySettingsService _mobilitySettingsService;

		public MobilityConfigurationFeature()
		{
			VersionHistory = new List<FeatureVersion5K>() 
            {
                FeatureVersion5K.Release16,
                FeatureVersion5K.Release39
            };

			SerializationKnowTypes.Add(typeof(MobilitySettings));
		}

		public override string Name
		{
			get
			{
				return GlobalResource.MobilitySettings;
			}
		}

		/// <summary>
		/// Always passes; neither the device nor the saved content is checked.
		/// </summary>
		public override bool Validate(IDevice device) 
        {
            return true;
        }


		public override void SetModelData(IDevice device, ResultCallback callback)
		{
			throw new System.NotImplementedException();
		}

		public override void SetModelEc(IDevice device, ResultCallback callback)
		{
			throw new System.NotImplementedException();
		}

		/// <summary>
		/// The device contributes only its agent version here; the data argument is stored only
		/// when it is an IModel.
		/// </summary>
		public override void Backup(IDevice device, object data = null) 
        {
        	Version = (FeatureVersion5K)device.Support.AgentVersion;
            if (data != null && data is IModel)
            {
                DataHolders.Add(data as IModel);
            }
        }


		public override void Restore(IDevice device, ResultCallback callback)
		{
			if (device == null)
			{
				callback.Invoke(new AsyncResponceEventArgs("No device was set"));
				return;
			}

			UploadMobileSettings(device, a =>
				                             {
				                             	if(a)
				                             	{
				                             		callback.Invoke(new AsyncResponceEventArgs());
				                             	}
				                             	else
				                             	{
				                             		callback.Invoke(new AsyncResponceEventArgs("Failed to upload mobile settings."));
				                             	}
				                             });
		}

		/// <summary>
		/// Fails on an empty backup or on one with no IMobilitySettings model. Each such model goes
		/// to RegisterMobilityDevices together with the caller's callback, so the service reports
		/// the result.
		/// </summary>
		private void UploadMobileSettings(IDevice device, System.Action<bool> callback)
		{
			if (DataHolders.Count == 0)
			{
				callback.Invoke(false);
				return;
			}
			bool hasMobilitySettings = false;
			foreach (IModel model in DataHolders)
			{
				if(model is IMobilitySettings)
				{
					var mobilitySettings = model as IMobilitySettings;
					hasMobilitySettings = true;
					if(_mobilitySettingsService == null) _mobilitySettingsService = new MobilitySettingsService();
					// Counts the entries across all levels of all mobility types, reset for each
					// model. For example, one type with levels of sizes 3 and 2 plus another with
					// a level of 4 gives 9.
					int mobilityCount = 0;
					mobilitySettings.MobilityTypeSettings.Keys.Apply(type =>
					                                                 {
					                                                 	mobilitySettings.MobilityTypeSettings[type].ForEach(level => mobilityCount += level.Count);
					                                                 });

					// The total count and the literal 2 are passed to the service together with
					// the settings and device.
					_mobilitySettingsService.RegisterMobilityDevices(mobilitySettings, device, mobilityCount, 2, callback);
				}
			}
			if (!hasMobilitySettings)
			{
				callback.Invoke(false);
			}
		}
	}
}
