/*
 * Turns unsigned 32-bit counter values, held as strings on a CMonitorDataObj, into rate strings,
 * writing each computed rate back onto that object as well as returning it.
 * CalculateTotalFramesAndDelta gives the total-frame difference p_delta that the four port methods
 * take, returning 0 on a first, "-1" or rejected sample, which makes those methods report "--".
 * Each method keeps its previous counter in a ref uint owned by the caller; 0 there means no
 * baseline, and rejected samples reset it to 0 so the next call reseeds. GetFrameCycleLength
 * supplies the multiplier for the port rates, and CompareArrays is a separate tolerance comparison
 * of double lists.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using static WmuxBusinessLogic.Link;
using System.Diagnostics;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// Every member is static and the class keeps no state of its own; the running counters live
    /// only in the callers' ref arguments.
    /// </summary>
    public sealed class CEthernetTraficCalculatorModel
    {
        private const int DEFAULT_FRAME_CYCLE_LENGTH = 1001; //in micro second
        /// <summary>
        /// Per-second ceilings, scaled by the background interval / 1000, that bound how large a
        /// backward counter jump may be and still be accepted as a wraparound.
        /// </summary>
        private const int MAX_NUMBER_TOTAL_FRAMES_IN_SECOND = 800;
        private const int MAX_NUMBER_FRAMES_IN_SECOND = 146000;
        private const int MAX_NUMBER_BYTES_IN_SECOND = 12500000;
        /// <summary>
        /// 2^31, half the uint range: when a counter went backward, a wrapped delta above this
        /// means it fell back by less than half the range, which the in-frames and in-bytes methods
        /// treat as a reset rather than a wrap.
        /// </summary>
        private const uint HALF_CIRCLE_DELTA = 2147483648;

        /// <summary>
        /// convert the value from TX_RATE field in Frames
        /// we need to know what time have pass from old value.
        /// </summary>
        /// <param name="p_ODUMonitorObj"></param>
        /// <param name="p_delta"></param>
        /// <param name="p_previusPortInFrames"></param>
        /// <returns></returns>
        public static string TpPortInFrames(CMonitorDataObj p_ODUMonitorObj, double p_delta, ref uint p_previusPortInFrames)
        {
            try
            {
                uint delta;
                string txRateFrames = string.Empty;
                // in restart there is a case that the txrate = -1, and we dont need to
                if (p_ODUMonitorObj.PortInFrames.Equals("-1") || p_delta == 0)
                {
                    // A p_delta of 0 is what CalculateTotalFramesAndDelta returns for a first,
                    // "-1" or rejected sample; leaving here also avoids dividing by it below, and
                    // the stored previous value is left untouched.
                    p_ODUMonitorObj.TxRateFrames = "-1";
                    return "--";
                }
                // Convert.ToUInt32 throws on text that is not a uint (negative, non-numeric, above
                // 4294967295); the catch then logs and returns "--" without changing the stored
                // previous value.
                uint fromFWframes = Convert.ToUInt32(p_ODUMonitorObj.PortInFrames);
                // 0 marks no baseline: seeding it with the current value makes this call's delta
                // 0, so the first rate reported is "0".
                if (p_previusPortInFrames == 0)
                {
                    p_previusPortInFrames = fromFWframes;
                }

                 int sleep = 0;

                sleep = GetFrameCycleLength();

                // Unsigned subtraction wraps: previous 4294967000 and current 200 give delta 496,
                // the frames counted across the wrap.
                delta = (fromFWframes - p_previusPortInFrames);

                // A backward counter is either a reset or a wrap. A delta above HALF_CIRCLE_DELTA
                // is taken as a reset: the baseline becomes 0 and "0" is returned. Otherwise the
                // wrap is accepted only if delta is within MAX_NUMBER_FRAMES_IN_SECOND *
                // BackgroundInterval / 1000, e.g. 292000 for an interval of 2000; beyond that "--"
                // is returned.
                if (fromFWframes < p_previusPortInFrames)
                {
                    if (delta > HALF_CIRCLE_DELTA)
                    {
                        p_ODUMonitorObj.TxRateFrames = "-1";
                        p_previusPortInFrames = 0;
                        return "0";
                    }

                    if (delta > ((long)MAX_NUMBER_FRAMES_IN_SECOND * LinkManager.CLAdapter.BackgroundInterval / 1000))
                    {
                        p_ODUMonitorObj.TxRateFrames = "-1";
                        p_previusPortInFrames = 0;
                        return "--";
                    }
                }
                // Rate is delta * sleep / p_delta, rounded with Math.Round's default
                // round-half-to-even: delta 2000, sleep 1001, p_delta 1000 gives 2002.
                long txRateFromFW = (long)Math.Round(Convert.ToDouble(delta) * (sleep) / p_delta);
                if (txRateFromFW > 4294967295)
                {
                    txRateFromFW -= 4294967295;
                }
                // The baseline advances only after a rate is computed; the early returns above
                // either keep it or zero it.
                p_previusPortInFrames = (fromFWframes);
                txRateFrames = txRateFromFW.ToString();
                p_ODUMonitorObj.TxRateFrames = txRateFrames;
                return txRateFrames;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return "--";
            }
        }

        /// <summary>
        /// convert the value from TX_RATE_KBYTE field in KBps
        /// this formula is done only by calculating the time 
        /// pass from the last detected value ,
        /// and can cause big deffrence from the original calculation. 
        /// </summary>
        /// <param name="p_ODUMonitorObj"></param>
        /// <param name="p_delta"></param>
        /// <param name="p_previusPortInBytes"></param>
        /// <returns></returns>
        public static string TpPortInBytes(CMonitorDataObj p_ODUMonitorObj, double p_delta, ref uint p_previusPortInBytes)
        {
            try
            {
                // in restart there is a case that the txrate = -1, and we dont need to
                if (p_ODUMonitorObj.PortInBytes.Equals("-1") || p_delta == 0)
                {
                    // Same guard as TpPortInFrames, with the "-1" marker written to TxRateKBps.
                    p_ODUMonitorObj.TxRateKBps = "-1";
                    return "--";
                }
                uint fromFWbytes = Convert.ToUInt32(p_ODUMonitorObj.PortInBytes);

                // Same seeding as the frame methods: a missing baseline gives delta 0 and a rate
                // of 0.
                if (p_previusPortInBytes == 0)
                {
                    p_previusPortInBytes = fromFWbytes;
                }

                uint delta;
                int sleep = 0;

                sleep = GetFrameCycleLength();

                delta = (fromFWbytes - p_previusPortInBytes);

                // Same reset/wrap split as TpPortInFrames, checked against the byte ceiling.
                if (fromFWbytes < p_previusPortInBytes)
                {
                    if (delta > HALF_CIRCLE_DELTA)
                    {
                        p_ODUMonitorObj.TxRateKBps = "-1";
                        p_previusPortInBytes = 0;
                        return "0";
                    }

                    // The long cast keeps the product out of int range trouble: 12500000 times any
                    // interval above 171 exceeds int.MaxValue.
                    if (delta > ((long)MAX_NUMBER_BYTES_IN_SECOND * LinkManager.CLAdapter.BackgroundInterval / 1000))
                    {
                        p_ODUMonitorObj.TxRateKBps = "-1";
                        p_previusPortInBytes = 0;
                        return "--";
                    }
                }
                // p_delta is not used in this step; the byte delta is scaled by sleep / 1000 here,
                // and p_delta enters in the conversion below.
                long txRateFromFW = (long)Math.Round(Convert.ToDouble(delta) * (sleep) / 1000); //bytes
                if (txRateFromFW > 4294967295)
                {
                    txRateFromFW -= 4294967295;
                }
                p_previusPortInBytes = (fromFWbytes);

                //convert the value from byte to Kbyte
                string portInBytes = string.Format((Math.Round((txRateFromFW / (125 * p_delta)), 1)).ToString(), "0.0");
                // The stored value is txRateFromFW / (125 * p_delta) rounded to one decimal in
                // double arithmetic: delta 125000 with sleep 1001 gives 125125, and with p_delta
                // 1000 that is 1.001, rounded to 1.0.
                p_ODUMonitorObj.TxRateKBps = portInBytes;
                return portInBytes;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return "--";
            }
        }

        /// <summary>
        ///  convert the value from RX_RATE_BYTE field in KBps
        /// </summary>
        /// <param name="p_ODUMonitorObj"></param>
        /// <param name="p_delta"></param>
        /// <param name="p_previusPortOutBytes"></param>
        /// <returns></returns>
        public static string TpPortOutBytes(CMonitorDataObj p_ODUMonitorObj, double p_delta, ref uint p_previusPortOutBytes)
        {
            try
            {   
                if (p_ODUMonitorObj.PortOutBytes.Equals("-1") || p_delta == 0)
                {
                    // Same guard as the other port methods, with the "-1" marker written to
                    // RxRateKBps.
                    p_ODUMonitorObj.RxRateKBps = "-1";
                    return "--";
                }
                uint fromFWbytes = Convert.ToUInt32(p_ODUMonitorObj.PortOutBytes);

                if (p_previusPortOutBytes == 0)
                {
                    p_previusPortOutBytes = fromFWbytes;
                }
                uint delta;
                int sleep = 0;

                sleep = GetFrameCycleLength();

                delta = (fromFWbytes - p_previusPortOutBytes);

                // There is no HALF_CIRCLE_DELTA test here: a backward counter whose wrapped delta
                // exceeds the scaled byte ceiling, which includes any small fall-back since it
                // yields a huge delta, reports "--" and clears the baseline; smaller wrapped
                // deltas are accepted as wraps.
                if (fromFWbytes < p_previusPortOutBytes && delta > ((long)MAX_NUMBER_BYTES_IN_SECOND * LinkManager.CLAdapter.BackgroundInterval / 1000))
                {
                    p_ODUMonitorObj.RxRateKBps = "-1";
                    p_previusPortOutBytes = 0;
                    return "--";
                }

                long txRateFromFW = (long)Math.Round(Convert.ToDouble(delta) * (sleep) / 1000); //bytes
                if (txRateFromFW > 4294967295)
                {
                    txRateFromFW -= 4294967295;
                }
                p_previusPortOutBytes = fromFWbytes;
                
                //convert the value from byte to Kbyte
                string portOutBytes = string.Format((Math.Round((txRateFromFW / (125 * p_delta)), 1)).ToString(), "0.0");
                // Same one-decimal conversion as TpPortInBytes.
                p_ODUMonitorObj.RxRateKBps = portOutBytes;
                return portOutBytes;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return "--";
            }
        }

        /// <summary>
        /// convert the value from the port out frames field in Frames
        /// </summary>
        /// <param name="p_ODUMonitorObj"></param>
        /// <param name="p_delta"></param>
        /// <param name="p_previusPortOutFrames"></param>
        /// <returns></returns>
        public static string TpPortOutFrames(CMonitorDataObj p_ODUMonitorObj, double p_delta, ref uint p_previusPortOutFrames)
        {
            try
            {
                string portOutFrames = null;
                if (p_ODUMonitorObj.PortOutFrames.Equals("-1") || p_delta == 0)
                {
                    // Same guard, with the "-1" marker written to RxRateFrames.
                    p_ODUMonitorObj.RxRateFrames = "-1";
                    return "--";
                }
                uint fromFWframes = Convert.ToUInt32(p_ODUMonitorObj.PortOutFrames);

                if (p_previusPortOutFrames == 0)
                {
                    p_previusPortOutFrames = fromFWframes;
                }
                uint delta;
                int sleep = 0;
                sleep = GetFrameCycleLength();

                delta = (fromFWframes - p_previusPortOutFrames);

                // Same single backward-jump check as TpPortOutBytes, against the frame ceiling.
                if (fromFWframes < p_previusPortOutFrames && delta > ((long)MAX_NUMBER_FRAMES_IN_SECOND * LinkManager.CLAdapter.BackgroundInterval / 1000))
                {
                    p_ODUMonitorObj.RxRateFrames = "-1";
                    p_previusPortOutFrames = 0;
                    return "--";
                }
                // Same delta * sleep / p_delta formula as TpPortInFrames.
                long txRateFromFW = (long)Math.Round(Convert.ToDouble(delta) * (sleep) / p_delta); //Frames
                if (txRateFromFW > 4294967295)
                {
                    txRateFromFW -= 4294967295;
                }
                p_previusPortOutFrames = (fromFWframes);
                portOutFrames = txRateFromFW.ToString();
                p_ODUMonitorObj.RxRateFrames = portOutFrames;
                return portOutFrames;
            }
            catch (Exception ex)
            {
               ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return "--";
            }
        }

        /// <summary>
        /// update the delta and return the total frams difference from last value
        /// </summary>
        /// <param name="totalFrames"></param>
        /// <param name="backgroundInterval"></param>
        /// <param name="p_previousTotalFrames"></param>
        /// <returns></returns>
        public static double CalculateTotalFramesAndDelta(string totalFrames, int backgroundInterval, ref uint p_previousTotalFrames)
        {
            // Stays 0 whenever no usable difference exists; the port methods treat 0 as no rate.
            double p_delta = 0;
            try
            {
                if (Convert.ToDouble(totalFrames) == -1)
                {
                    return p_delta;
                }
                uint cuttentTotalFrames = Convert.ToUInt32(totalFrames);

                //idf the device revers the first calculation will be wrong, so we ignore the first calculation
                if (p_previousTotalFrames == 0)
                {
                    // A counter that really reads 0 is stored as 0 as well, so the following call
                    // is again treated as a first sample.
                    p_previousTotalFrames = cuttentTotalFrames;
                    return p_delta;
                }

                // The uint subtraction wraps before conversion, so previous 4294967290 and current
                // 10 give 16.
                p_delta = Convert.ToDouble(cuttentTotalFrames - p_previousTotalFrames);

                // A backward counter counts as a wrap only if the difference is below
                // MAX_NUMBER_TOTAL_FRAMES_IN_SECOND * backgroundInterval / 1000 in int arithmetic
                // (interval 1500 gives 1200); otherwise 0 is returned. Either way the baseline
                // moves to the current value.
                if (cuttentTotalFrames < p_previousTotalFrames && p_delta >= (MAX_NUMBER_TOTAL_FRAMES_IN_SECOND * backgroundInterval / 1000))
                {
                    p_delta = 0;
                }
                p_previousTotalFrames = cuttentTotalFrames;

            }
            catch (Exception ex)
            {
                // If parsing threw, p_delta is still 0 and the baseline is unchanged.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return p_delta;
        }

        /// <summary>
        /// Gives the multiplier the four port methods apply to their deltas:
        /// DEFAULT_FRAME_CYCLE_LENGTH, unless CBWSupported is set and GlobalConsts.RFD is positive,
        /// in which case 1000000 / RFD with integer division, e.g. RFD 3000 gives 333. Any
        /// exception falls back to the default.
        /// </summary>
        private static int GetFrameCycleLength()
        {
            try
            {
                int RFD = 0;
                int frameCycleLength = DEFAULT_FRAME_CYCLE_LENGTH;
                if (LocalProductId.CBWSupported)
                {
                    RFD = GlobalConsts.RFD;
                    if (RFD > 0)
                    {
                        frameCycleLength = 1000000 / RFD;
                    }
                }
                return frameCycleLength;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return DEFAULT_FRAME_CYCLE_LENGTH;
            }
        }

        /// <summary>
        /// compare between 2 double type array using delte.
        /// if both arrays are null consider equals, if only one is null consider different
        /// return true in case they are equal, false in other case
        /// </summary>
        /// <param name="Delta"> presidsion</param>
        /// <param name="p_ArrListReceived">Array of numbers</param>
        /// <param name="p_ArrListLast">Array of numbers</param>
        /// <returns></returns>
        public static bool CompareArrays(List<double> p_ArrListLast, List<double> p_ArrListReceived, double Delta)
        {
            // Null handling and the count check return early, so the loop sees only equal-length
            // lists. A pair differs when its absolute difference is equal to or above Delta, so
            // Delta 0 makes any two non-empty lists unequal while two empty lists stay equal. A
            // NaN element makes the >= test false, so it never causes a mismatch. An exception is
            // logged and reported as unequal.
            try
            {
                //checking nulls
                if (p_ArrListLast == null && p_ArrListReceived != null)
                {
                    return false;
                }
                if (p_ArrListLast != null && p_ArrListReceived == null)
                {
                    return false;
                }
                if (p_ArrListLast == null && p_ArrListReceived == null)
                {
                    return true;
                }
                if (p_ArrListLast.Count != p_ArrListReceived.Count)
                {
                    return false;
                }
                //checking if array is the same size
                 if (p_ArrListLast.Count == p_ArrListReceived.Count)
                {
                    for (int ind = 0; ind < p_ArrListLast.Count; ind++)
                    {
                        //checks if one number is greater than the other (presidsion)
                        if (Math.Abs(p_ArrListLast[ind] - p_ArrListReceived[ind]) >= Delta)
                        {

                            return false;
                        }


                    }
                }
                return true;


            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }
    }
}
