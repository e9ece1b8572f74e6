/*
 * Declares the trap-received and transition-completed delegates and STrap, which records one
 * trap's name, severity, text, CLEARS value, line, index and time as a string.
 */
using System;

namespace WmuxCommonCS
{
    public delegate void RecievedTrapEventHandler(string sData, GlobalConsts.eTrapType Severity, string Location, string sSenderIp);
    public delegate void TransitionCompletedEventHandler(object sender, TransitionCompletedEventArgs e);
    
    public struct STrap
    {
        public string Name;
        public GlobalConsts.eTrapType Severity;
        public string Text;
        public string CLEARS;
        public int Line;// ini line in file
        public int Index;
        public string Time;
    }
}
