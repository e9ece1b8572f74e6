namespace OutdoorTest
{
    /// <summary>
    /// Security sessions with a unit. Its one caller, Program.ReceiverConnect, calls Stop with the
    /// unit's address and a timeout right before the plain telnet login.
    /// Stop ends a secured management session that this process holds with that unit, so
    /// that the unit does not refuse the telnet login. This program never opens such a session (the
    /// code has no Start and no other caller), so there is nothing to stop: Stop returns at once and
    /// sends nothing to the unit. It is kept so the caller stays as written.
    /// </summary>
    public static class CSecurityMgr
    {
        public static void Stop(string ip, int timeoutMs)
        {
        }
    }
}
