/*
 * Tracks a sliding window of ten counter samples, each pairing a frame count with a value count,
 * and derives an average rate from them. Add fills slots marked free by the -1 sentinel in order;
 * once all ten are used, it drops the oldest sample and appends the new one at the end. Average
 * divides the value growth by the frame growth between the newest slot and an older slot.
 * FirstIndex picks that older slot so the frame span fits limits derived from GlobalConsts.RFD.
 * Subscribers to Changed receive the array after each successful Add, with the average as text, or
 * "-1" while the window is still filling.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WmuxCommonCS;

namespace WmuxSnmpMng
{
    public class CPER : IDisposable
    {
        /// <summary>
        /// One sample; a Frames of -1 marks the slot as unused, and FirstIndex also skips slots
        /// whose Frames is 0.
        /// </summary>
        public struct PER
        {
            public CUInt32 Val;
            public CUInt32 Frames;
        }

        /// <summary>
        /// Avg carries the result of Average as text, or "-1" when no average was computed.
        /// </summary>
        public delegate void ChangedEventHandler(PER[] myArr, string Avg);

        public event ChangedEventHandler Changed;

        private PER[] ArrPER;
        /// <summary>
        /// Sentinels compared against Frames in FirstIndex: -1 for an unused slot, and 0, which is
        /// skipped as well.
        /// </summary>
        private CUInt32 n1 = new CUInt32(-1);
        private CUInt32 n0 = new CUInt32(0);

        private CUInt32 m1, m2;

        /// <summary>
        /// Frame-span window used by FirstIndex; calculateFrameSampleLimits overwrites it in the
        /// constructor and again before each search.
        /// </summary>
        private CUInt32 m_qualityMinFramesNum = new CUInt32(DEFUALT_MIN_QUALITY_FRAMES);
        private CUInt32 m_qualityMaxFramesNum = new CUInt32(DEFUALT_MAX_QUALITY_FRAMES);

        private const int DEFUALT_MIN_QUALITY_FRAMES = 9000;
        private const int DEFUALT_MAX_QUALITY_FRAMES = 18000;

        public CPER()
        {
            try
            {
                // Fills all ten slots with the -1 sentinel before the limits are computed.
                Reset(ref ArrPER);
                this.calculateFrameSampleLimits();
                if (Changed != null)
                {
                    Changed(this.ArrPER, "-1");
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        public PER[] GetArr
        {
            get
            {
                return ArrPER;
            }
            set
            {
                ArrPER = value;
            }
        }

        /// <summary>
        /// Returns a copy of the array so callers can't reorder the live window, though the CUInt32
        /// objects inside are shared with it.
        /// </summary>
        public PER[] GetData()
        {
            return (PER[])ArrPER.Clone();
        }

        /// <summary>
        /// Copies Arr into the existing window starting at slot 0; an Arr longer than the window
        /// throws, and the result is false either way.
        /// </summary>
        public bool SetData(PER[] Arr)
        {
            Arr.CopyTo(ArrPER, 0);
            return false;
        }

        public void Reset()
        {
            Reset(ref ArrPER);
        }

         /// <summary>
         /// Arr either aliases ArrPER, because Reset() passes the field by ref, or is a separate
         /// buffer, because Add passes an 11-slot array.
         /// </summary>
         private void Reset(ref PER[] Arr)
        {
            // ArrPER is rebuilt as a 10-slot array keeping its first ten entries; when Arr is the
            // field by ref it now sees the new array, so the loop below marks the whole window
            // free, while from Add the loop marks only the separate buffer.
            if (ArrPER != null)
            {
                PER[] newArr = new PER[10];
                Array.Copy(ArrPER, newArr, Math.Min(ArrPER.Length, newArr.Length));
                ArrPER = newArr;
            }
            else
            {
                this.ArrPER = new PER[10];

            }

            try
            {
                for (int i = 0; i <= Arr.GetUpperBound(0); i++)
                {
                    Arr[i].Frames = new CUInt32(-1);
                    Arr[i].Val = new CUInt32(-1);
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        public double Average()
        {
            // FirstIndex returns -1 when there is too little history and -2 when the nearest
            // qualifying sample spans too many frames; both become -1 here.
            int ind = FirstIndex();
            try
            {

                if (ind < 0)
                {
                    return -1;
                }
                m1 = new CUInt32(0);
                // Example: newest Val 50 and Frames 30000, chosen slot Val 20 and Frames 20000,
                // gives 30 / 10000 = 0.003.
                m1 = ArrPER[ArrPER.GetUpperBound(0)].Val - ArrPER[ind].Val;

                m2 = new CUInt32(0);
                m2 = (ArrPER[ArrPER.GetUpperBound(0)].Frames - ArrPER[ind].Frames);
                // Both differences pass through their string form to become doubles; any exception
                // is logged and 0 is returned.
                return double.Parse(m1.ToString()) / double.Parse(m2.ToString());
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }

            return 0;
        }


        public bool Add(CUInt32 Frames, CUInt32 Val)
        {
            PER[] Arr = null;
            // Index of the first slot still holding the -1 sentinel, or -1 once all ten are
            // filled.
            int count = FirstFree();

            try
            {
                // While the window is filling, no average is computed and subscribers get "-1".
                if (count != -1)
                {
                    ArrPER[count].Frames = Frames;
                    ArrPER[count].Val = Val;
                    if (Changed != null)
                    {
                        Changed(ArrPER, "-1");
                    }
                    return true;
                }
                else
                {
                    // Window full: build an 11-slot copy with the new sample at the end, then copy
                    // slots 1..10 back so the oldest sample falls off.
                    Arr = new PER[11];

                    Reset(ref Arr);
                    ArrPER.CopyTo(Arr, 0);
                    
                    // A frame count not greater than 0 is rejected; the window stays unchanged and
                    // false is returned.
                    if (Frames > new CUInt32(0))
                    {                        
                        Arr[10].Frames = Frames;
                        Arr[10].Val = Val;

                        Array.Copy(Arr, 1, ArrPER, 0, 10);
                        if (Changed != null)
                        {
                            // Average runs after the shift, so it already includes the new sample.
                            Changed(ArrPER, Average().ToString());
                        }

                        return true;
                    }
                }

                // Error: All Values must contain Current Freames
                return false;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }

            return false;
        }

        #region IDisposable Members

        public void Dispose()
        {
            try
            {
                if (ArrPER != null)
                {
                    Array.Clear(ArrPER, 0, ArrPER.Length);
                    ArrPER = new PER[0];
                }
                m1 = null;
                m2 = null;
                n1 = null;
                n0 = null;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        void IDisposable.Dispose()
        {
            this.Dispose();
        }

        #endregion

        private int FirstFree()
        {
            int i = 0;
            CUInt32 one = new CUInt32(-1);
            try
            {
                for (i = 0; i <= this.ArrPER.GetUpperBound(0); i++)
                {
                    // A slot counts as free when its Frames equals the -1 sentinel; if the scan
                    // throws, 0 is returned and Add writes into slot 0.
                    if (this.ArrPER[i].Frames != null && this.ArrPER[i].Frames == one)
                    {
                        return i;
                    }
                }
                return -1;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }

            return 0;
        }

        private int FirstIndex()
        {
            CUInt32 temp = null;
            int i = 0;
            try
            {
                this.calculateFrameSampleLimits();
                // Scans from the second-newest slot back towards the oldest, stopping at the first
                // usable slot whose frame distance to the newest reaches the minimum.
                for (i = this.ArrPER.GetUpperBound(0) - 1; i >= 0; i += -1)
                {
                    if ((this.ArrPER[i].Frames != n1) & (this.ArrPER[i].Frames != n0))
                    {
                        temp = ArrPER[ArrPER.GetUpperBound(0)].Frames - ArrPER[i].Frames;
                        // Example with limits 9000 and 18000: a distance of 12000 returns that
                        // index, and a distance of 20000 returns -2.
                        if (temp >= m_qualityMinFramesNum)
                        {
                            if (temp < m_qualityMaxFramesNum)
                            {
                                return i;
                            }
                            else
                            {
                                return -2;
                            }
                        }
                    }
                }

                //Handle Grad Cases:
                /* Wasn't Enough Data to achieve Average:     For Cases of Grad When PER very small:   RFD: 1,000,000  where Min is 9000=8 sec */
                CUInt32 buff = (CUInt32)1000;
                // temp stays null when no older slot had real frames.
                if ((object)temp == null)
                {
                    return -1;
                }
                // Otherwise temp is the distance of the last slot checked and is below the
                // minimum; if it falls short by less than 1000 frames, slot 0 is used anyway. For
                // example, a minimum of 9000 and a distance of 8500 differ by 500, so 0 is
                // returned.
                if (m_qualityMinFramesNum - temp < buff) //If The Diff Is considrable - The Amount of Framess Needed is not sufficianet and it will be OK 
                {
                    return 0;
                }
                return -1;

            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }

            return 0;
        }

        ~CPER()
        {
            Dispose();
        }
        

        /// <summary>
        /// Sets the search window to 9 and 18 frame cycles; for example, RFD 500 gives a cycle of
        /// 2000, so the window is 18000 to 36000 frames.
        /// </summary>
        private void calculateFrameSampleLimits()
        {
            try
            {
                int probFrameCycle = 0;
                probFrameCycle = this.getFrameCycleLength(); //This sample can be inaccurate by itself.

                if (probFrameCycle > 0)
                {
                    m_qualityMinFramesNum = new CUInt32(9) * probFrameCycle;
                    m_qualityMaxFramesNum = new CUInt32(18) * probFrameCycle;
                }
                else
                {
                    m_qualityMinFramesNum = new CUInt32(DEFUALT_MIN_QUALITY_FRAMES);
                    m_qualityMaxFramesNum = new CUInt32(DEFUALT_MAX_QUALITY_FRAMES);
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }


        public int getFrameCycleLength()
        {
            try
            {
                int lLFDValue = 0;
                int pFrameCycle = 0;
                if (GlobalMethods.IsNumeric(GlobalConsts.RFD))
                {

                    lLFDValue = GlobalConsts.RFD;
                    if (lLFDValue > 0)
                    {
                        // Integer division: RFD 3 gives 333333, and an RFD above 1000000 gives 0,
                        // which also selects the defaults.
                        pFrameCycle = Convert.ToInt32(1000000 / lLFDValue);
                    }

                }
                return pFrameCycle;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return -1;
            }
        }



    }
}
