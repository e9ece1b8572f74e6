using System;

namespace WmuxDALImpl
{
    internal struct TxRxRatePair
    {
        // информация для расчета
        //rx_peak, как число 32 бита - счетчик количества бит на tx_if_iface_unuencrypted_bytes, 
        //как число 64 бита - счетчик количества байт, 
        //расчёт - tx_peak=((tx_if_iface_unuencrypted_bytes_low)*8)/(10^6)), tx_data_rate=tx_peak/10, Mbit/sec 
        //где rx_if_iface_unuencrypted_bytes_low - младшие 32 бит счетчика

        //rx_peak, как число 32 бита - счетчик количества бит на rx_if_iface_unuencrypted_bytes, 
        //как число 64 бита - счетчик количества байт, 
        //расчёт - rx_peak=((rx_if_iface_unuencrypted_bytes_low)*8)/(10^6)), rx_data_rate=rx_peak/10, Mbit/sec 
        //где rx_if_iface_unuencrypted_bytes_low - младшие 32 бит счетчика

        //tx_peak=((sum(tx_if_iface_unuencrypted_bytes_low)*8)/(10^6)), tx_data_rate=tx_peak/10, Mbit/sec 
        //, sum(tx_if_iface_unuencrypted_bytes_low) - сумма младших 32 бита счетчиков обоих портов

        //rx_peak=((sum(rx_if_iface_unuencrypted_bytes_low)*8)/(10^6)), rx_data_rate=rx_peak/10, Mbit/sec 
        //, sum(rx_if_iface_unuencrypted_bytes_low) - сумма младших 32 бита счетчиков обоих портов

        // за прошедшую секунду

        internal UInt32 Previous;
        /// <summary>
        /// Rate text from the previous one-second sample.
        /// </summary>
        internal string PreviousCalculated;
        /// <summary>
        /// Rate over both ports, summing the low 32 bits of each counter; e.g. 10,000,000 bytes
        /// gives 10,000,000*8/10^6 = 80 peak, 80/10 = 8 Mbit/sec.
        /// </summary>
        internal string Calculated;
        /// <summary>
        /// Rate for Lan1 alone, using the same formula on its own counter.
        /// </summary>
        internal string CalculatedLan1;
        /// <summary>
        /// Rate for Lan2 alone, using the same formula on its own counter.
        /// </summary>
        internal string CalculatedLan2;
        /// <summary>
        /// Set when two successive counter readings give a zero delta.
        /// </summary>
        internal bool IsDeltaZeroOccur;
    }
}
