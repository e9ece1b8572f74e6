namespace WmuxDALImpl
{
    using System.Runtime.Serialization;
    using LogoFX.Core;
    using LogoFX.Data;
    using WmuxDALIntefaces;

    /// <summary>
    /// Represents system data
    /// </summary>
    [DataContract(Name = "System", Namespace = "")]
    public class CSystem : Model, ISystem
    {
        /// <summary>
        /// Gets or sets system object Id. Always "wmxSystem".
        /// </summary>
        [DataMember]
        public string SysObjectId { get; set; }
    
        /// <summary>
        /// The system description (contains model number and release).
        /// </summary>
        [DataMember]
        public string SysDescription { get; set; }
        
        /// <summary>
        /// Information about the device maintainer.
        /// </summary>
        [DataMember]
        public string SysContact { get; set; }
         
        /// <summary>
        /// Gets or sets LogicalWMobileWimaxSystemUpTime.
        /// </summary>
        [DataMember]
        public string SysUpTime { get; set; }
    
        /// <summary>
        /// Sector id
        /// </summary>
        [DataMember]
        public string SectorId { get; set; }
        
        /// <summary>
        /// Name of the device
        /// </summary>
        [DataMember]
        public string SysName { get; set; }
       
        /// <summary>
        /// Location of the device
        /// </summary>
        [DataMember]
        public string SysLocation { get; set; }
  
        /// <summary>
        /// Holds the Mobile Link Password 
        /// </summary>
        [DataMember]
        public string LinkPassword { get; set; }
   
        /// <summary>
        /// Clones system data
        /// </summary>
        /// <returns>System</returns>
        public ISystem Clone()
        {
            // All members are strings, which cannot be changed in place, so the copy is
            // independent of this instance. LinkPassword is copied as well.
            return new CSystem()
            {
                SysObjectId = this.SysObjectId,
                SysDescription = this.SysDescription,
                SysContact = this.SysContact,
                SysUpTime = this.SysUpTime,
                SectorId = this.SectorId,
                SysName = this.SysName,
                SysLocation = this.SysLocation,
                LinkPassword = this.LinkPassword
            };
        }
    }
}
