/*
 * Holds an uplink and a downlink count that raise change notifications when set. Two subclasses
 * split one stream of updates by the isTs flag: NumOfTs keeps only updates where isTs is true, and
 * ResourcePercentage keeps only those where it is false. So the same call sent to one instance of
 * each changes exactly one of them.
 */
using WmuxDALIntefaces;
namespace WmuxDALImpl
{
    public abstract class NumOfResources : LogoFX.Data.Model, INumOfResources
    {
       
         protected int _up;
         protected int _down;

         public abstract void UpdateDownLinkResources(int value, bool isTs);
         public abstract void UpdateUpLinkResources(int value, bool isTs);

         public int UpLink
         {
            get { return this._up; }
            set 
            { 
                _up = value;
                OnPropertyChanged(()=> UpLink);
            }
        }

         public int DownLink
         {
             get { return this._down; }
             set 
             {
                 _down = value;
                 OnPropertyChanged(()=> DownLink);
             }
         }

         /// <summary>
         /// Goes through the property setters rather than the fields, so each reset to 0 raises a
         /// notification.
         /// </summary>
         public void Clear()
         {
             this.DownLink = 0;
             this.UpLink = 0;
         }
    }

    public class NumOfTs : NumOfResources
    {

        public override void UpdateDownLinkResources(int value, bool isTs)
        {
            // Updates with isTs false are ignored, which leaves the current value and raises no
            // notification.
            if (!isTs)
                return;

            DownLink = value;
        }

        public override void UpdateUpLinkResources(int value, bool isTs)
        {
            if (!isTs)
                return;

            UpLink = value;
        }
    }

    public class ResourcePercentage : NumOfResources
    {

        public override void UpdateDownLinkResources(int value, bool isTs)
        {
            if (isTs)
                return;

            DownLink = value;
        }

        public override void UpdateUpLinkResources(int value, bool isTs)
        {
            if (isTs)
                return;

            UpLink = value;
        }

    }

}
