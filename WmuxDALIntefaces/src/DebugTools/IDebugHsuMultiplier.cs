/*
 * Debug contract that holds a desired and a real HSU count and turns indexes and counters into
 * session ids while a simulator may be active.
 */
namespace WmuxDALIntefaces.DebugTools
{
    public interface IDebugHsuMultiplier 
    {
        int DesiredNumOfHsus { get;  }
        int RealNumOfHsus { get; set; }
        bool IsSimulatorActive { get; }
        string GenerateSessionId(int index, string sessionId);

        string ProvideCorrectSessionId(string sessionId);

        int GetHsuCounter(int counter);

        bool IsFullMonitorRequired { get; }

        string GetSessionIdByIndex(int index);
    }
}
