/*
 * Backs up a sector's HSU connection table and writes it back on restore. Backup stores the agent
 * version and the sector's table, and Restore runs SetModelData. When the device supports Gen4 and
 * the backup is Release39 or later, SetModelData copies the saved port connections into the
 * sector's table and sends the whole table as bytes. Otherwise it stages the connections as the
 * MembershipState attribute and sends a general set request.
 */
using System;
using System.Collections.Generic;
using LogoFX.Async;
using LogoFX.Data;
using System.Runtime.Serialization;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    [DataContract(Name = "HsuConnectionTableFeature", Namespace = "")]
    public class HsuConnectionTableFeature : FeatureBase5K
    {
        public HsuConnectionTableFeature()
        {
            VersionHistory = new List<FeatureVersion5K>()
            {
                FeatureVersion5K.Release35
            };
            SerializationKnowTypes.Add(typeof(HsuConnectionTable));
            SerializationKnowTypes.Add(typeof(PortConnections));
        }

        public override string Name
        {
            get
            {
                return GlobalResource.HsuConnectionTableTitle;
            }
        }

        public override bool Validate(IDevice device)
        {
        	var agentVersion = (FeatureVersion5K)device.Support.AgentVersion;
			// Rejects a backup only when it was taken on a newer version than the device runs and
			// the device is below Release39. Example: a Release39 backup on a Release35 device
			// gives false, while a device at Release39 or later gives true whatever the backup
			// version.
			if (Version > agentVersion && agentVersion < FeatureVersion5K.Release39)
			{
				return false;
			}
        	return true;
        }

		public override void SetModelData(IDevice device, ResultCallback callback)
		{
			if (device == null)
			{
				callback.Invoke(new AsyncResponceEventArgs("No device was set")); 
				return;
			}
			// Set when at least one saved table has port connections for a sector device. Without
			// it nothing is sent, and the restore succeeds at once.
			bool atLeastOnUpdate = false;
            foreach(IModel model in DataHolders)
            {
		        if (model is IHsuConnectionTable && device is IBtsSector) 
		        {
		            IHsuConnectionTable hsuConnectionTable = model as IHsuConnectionTable;
					if (hsuConnectionTable.PortConnections != null)
					{
						atLeastOnUpdate = true;
						// The byte path needs both Gen4 support and a backup taken at Release39 or
						// later. The casts require the sector's table to be the concrete
						// HsuConnectionTable, and GenerateBytes runs before its bytes are read
						// below.
						if (device.Support.Gen4Supported && Version >= FeatureVersion5K.Release39)
						{
							((HsuConnectionTable)((IBtsSector)device).HsuConnectionTable).PortConnections = hsuConnectionTable.PortConnections;
							((HsuConnectionTable)((IBtsSector)device).HsuConnectionTable).GenerateBytes();
						}
						else
						{
							device.SetAttributeData(MibAttributes.MembershipState, hsuConnectionTable.PortConnections);
						}
					}
					
                }
            }
            if (atLeastOnUpdate)
            {
                if (device.Support.Gen4Supported && Version >= FeatureVersion5K.Release39)
                {
                    // The same condition as above picks the request, so the data sent matches how
                    // it was staged: the table's byte form for the byte path, or a general set for
                    // the staged attribute.
                    device.SetHexDataRequest(BLConsts.eMPBLInterrupts.GENERAL_SET, MibAttributes.HbsBridgeEntireRestrictionTable, 0, ((IBtsSector)device).HsuConnectionTable.HsuConnectionsBytes, result =>
                    {
                        // Both branches report an empty response on success, or the error's
                        // description and exception.
                        var eea = result.Error == null ? new AsyncResponceEventArgs() :
                            new AsyncResponceEventArgs(result.Error.Description, result.Error.Exception);
                        callback.Invoke(eea);
                    });
                }
                else
                {
                    device.SetDataRequest(BLConsts.eMPBLInterrupts.GENERAL_SET, result =>
                    {
                        var eea = result.Error == null ? new AsyncResponceEventArgs() :
                            new AsyncResponceEventArgs(result.Error.Description, result.Error.Exception);
                        callback.Invoke(eea);
                    });
                }
            }
            else
            {
                callback.Invoke(new AsyncResponceEventArgs());
                return;
			}
		}

		public override void SetModelEc(IDevice device, ResultCallback callback)
		{
			throw new NotImplementedException();
		}

		/// <summary>
		/// Only sector devices contribute a table. For any other device only the version is
		/// recorded, so a later restore sends nothing and reports success. The data argument is not
		/// used.
		/// </summary>
		public override void Backup(IDevice device, object data = null)
		{
        	Version = (FeatureVersion5K)device.Support.AgentVersion;
            if (device is IBtsSector)
            {
                DataHolders.Add(((IBtsSector) device).HsuConnectionTable);
            }
        }

		public override void Restore(IDevice device, ResultCallback callback)
		{
			SetModelData(device, callback);
		}
    }
}
