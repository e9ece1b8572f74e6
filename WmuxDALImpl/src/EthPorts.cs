using System;

namespace WmuxDALImpl
{
    /// <summary>
    /// Both selects Lan1 and Lan2 together rather than a single port.
    /// </summary>
    internal enum EthPorts
    {
        Lan1,
        Lan2,
        Both
    }
    
    // структура состоящая из порта и индекса,
    // который хранит сколько раз операнды клиентов 
    // для данного порта сработали (прочитаны),
    // чтобы читать список операндов только в том случае, если они изменились
    // если ParseIndex = -1, операнд не парсился (только что выбран для опроса)
    // если ParseIndex > 0, но значения операндов не изменились последние Х итераций,
    // заново парсить его не нужно
    internal struct EthPortRates
    {
        /// <summary>
        /// Port whose client operands are being polled.
        /// </summary>
        public EthPorts Port;
        /// <summary>
        /// -1 means not yet parsed; a positive count lets unchanged operands skip re-parsing.
        /// </summary>
        public Int32 ParseIndex;
    }
}
