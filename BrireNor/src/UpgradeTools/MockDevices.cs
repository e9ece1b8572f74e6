/*
 * Supplies a fixed, hard-coded set of device endpoints as a list of IpCommunityPair values. Each
 * pair is built from a dotted IPv4 address string and a second string that is identical for every
 * entry. Nothing is read from configuration, the network or disk. Create is the single entry
 * point: it allocates a fresh list, fills it from the initializer below and returns it, so no
 * state is shared between calls. The pair type is reached through the static using of BLConsts
 * rather than a namespace import, so removing that directive breaks every constructor call here.
 */
namespace BrireNor.UpgradeTools
{
    using System.Collections.Generic;

    using static WmuxCommonCS.BLConsts;

    /// <summary>
    /// Static and internal, so it holds no instance state and can only be used from inside this
    /// assembly. Every piece of data it exposes lives in the local initializer of Create.
    /// </summary>
    internal static class MockDevices
    {
        /// <summary>
        /// Takes no input and has no branches, so apart from allocation it cannot fail, and it
        /// never returns null or an empty list. Each call builds a brand-new list and brand-new
        /// pair objects. A caller that sorts, filters or removes entries changes only its own copy,
        /// and the next call returns the full set again in its original order.
        /// </summary>
        internal static List<IpCommunityPair> Create()
        {
            // The collection initializer calls Add once per entry, in the order written, so the
            // returned list has exactly this sequence. The entries are grouped by address prefix
            // but are not sorted numerically: some groups list a high host number before the low
            // ones, and a second run of entries for the first prefixes follows much later. Code
            // that expects numeric order must sort the list itself. List does not reject
            // duplicates, so pasting in an address that is already present makes it appear twice
            // and be handed to the caller twice. To add or retire a device, edit this initializer;
            // no other code in this class needs to change. Keep the second argument consistent
            // with the existing entries unless a device really needs a different value, since
            // every current entry uses the same one. The address strings are passed through as
            // plain text with no parsing or validation here, so a typo such as a missing octet is
            // only caught, if at all, by whatever code later consumes the pair.
            List<IpCommunityPair> devices = new List<IpCommunityPair>
            {
                new IpCommunityPair("10.105.1.2", "netman"),
                new IpCommunityPair("10.105.2.2", "netman"),
                new IpCommunityPair("10.105.3.2", "netman"),
                new IpCommunityPair("10.105.4.2", "netman"),
                new IpCommunityPair("10.105.5.2", "netman"),
                new IpCommunityPair("10.105.6.2", "netman"),
                new IpCommunityPair("10.105.7.2", "netman"),
                new IpCommunityPair("10.105.7.4", "netman"),
                new IpCommunityPair("10.105.7.14", "netman"),
                new IpCommunityPair("10.105.8.2", "netman"),
                new IpCommunityPair("10.105.8.4", "netman"),
                new IpCommunityPair("10.105.9.2", "netman"),
                new IpCommunityPair("10.105.10.2", "netman"),
                new IpCommunityPair("10.105.11.2", "netman"),
                new IpCommunityPair("10.105.12.2", "netman"),
                new IpCommunityPair("10.105.13.2", "netman"),
                new IpCommunityPair("10.105.14.2", "netman"),
                new IpCommunityPair("10.105.15.2", "netman"),
                new IpCommunityPair("10.200.1.2", "netman"),
                new IpCommunityPair("10.200.2.2", "netman"),
                new IpCommunityPair("10.200.3.2", "netman"),
                new IpCommunityPair("10.200.4.2", "netman"),
                new IpCommunityPair("10.200.5.2", "netman"),
                new IpCommunityPair("10.200.6.2", "netman"),
                new IpCommunityPair("10.200.7.2", "netman"),
                new IpCommunityPair("10.200.8.2", "netman"),
                new IpCommunityPair("10.106.1.200", "netman"),
                new IpCommunityPair("10.106.1.1", "netman"),
                new IpCommunityPair("10.106.1.2", "netman"),
                new IpCommunityPair("10.106.1.3", "netman"),
                new IpCommunityPair("10.106.1.4", "netman"),
                new IpCommunityPair("10.106.2.200", "netman"),
                new IpCommunityPair("10.106.2.1", "netman"),
                new IpCommunityPair("10.106.2.2", "netman"),
                new IpCommunityPair("10.106.2.3", "netman"),
                new IpCommunityPair("10.106.2.4", "netman"),
                new IpCommunityPair("10.50.1.200", "netman"),
                new IpCommunityPair("10.50.1.1", "netman"),
                new IpCommunityPair("10.50.1.2", "netman"),
                new IpCommunityPair("10.50.1.3", "netman"),
                new IpCommunityPair("10.50.1.4", "netman"),
                new IpCommunityPair("10.50.1.5", "netman"),
                new IpCommunityPair("10.50.1.6", "netman"),
                new IpCommunityPair("10.50.1.7", "netman"),
                new IpCommunityPair("10.50.1.8", "netman"),
                new IpCommunityPair("10.50.1.9", "netman"),
                new IpCommunityPair("10.50.1.10", "netman"),
                new IpCommunityPair("10.50.1.11", "netman"),
                new IpCommunityPair("10.50.1.12", "netman"),
                new IpCommunityPair("10.50.1.13", "netman"),
                new IpCommunityPair("10.50.1.14", "netman"),
                new IpCommunityPair("10.50.1.15", "netman"),
                new IpCommunityPair("10.50.1.16", "netman"),
                new IpCommunityPair("10.50.1.17", "netman"),
                new IpCommunityPair("10.50.1.18", "netman"),
                new IpCommunityPair("10.50.1.19", "netman"),
                new IpCommunityPair("10.50.1.20", "netman"),
                new IpCommunityPair("10.50.1.21", "netman"),
                new IpCommunityPair("10.50.1.22", "netman"),
                new IpCommunityPair("10.50.1.23", "netman"),
                new IpCommunityPair("10.50.1.24", "netman"),
                new IpCommunityPair("10.50.1.25", "netman"),
                new IpCommunityPair("10.50.1.26", "netman"),
                new IpCommunityPair("10.50.1.27", "netman"),
                new IpCommunityPair("10.50.1.28", "netman"),
                new IpCommunityPair("10.50.1.29", "netman"),
                new IpCommunityPair("10.50.1.30", "netman"),
                new IpCommunityPair("10.50.1.31", "netman"),
                new IpCommunityPair("10.50.1.32", "netman"),
                new IpCommunityPair("10.108.1.200", "netman"),
                new IpCommunityPair("10.108.1.1", "netman"),
                new IpCommunityPair("10.108.1.2", "netman"),
                new IpCommunityPair("10.108.1.3", "netman"),
                new IpCommunityPair("10.108.1.4", "netman"),
                new IpCommunityPair("10.108.2.200", "netman"),
                new IpCommunityPair("10.108.2.1", "netman"),
                new IpCommunityPair("10.108.2.2", "netman"),
                new IpCommunityPair("10.108.2.3", "netman"),
                new IpCommunityPair("10.108.2.4", "netman"),
                new IpCommunityPair("10.108.3.200", "netman"),
                new IpCommunityPair("10.108.3.1", "netman"),
                new IpCommunityPair("10.108.3.2", "netman"),
                new IpCommunityPair("10.108.3.3", "netman"),
                new IpCommunityPair("10.108.3.4", "netman"),
                new IpCommunityPair("10.108.4.200", "netman"),
                new IpCommunityPair("10.108.4.1", "netman"),
                new IpCommunityPair("10.108.4.2", "netman"),
                new IpCommunityPair("10.108.4.3", "netman"),
                new IpCommunityPair("10.108.4.4", "netman"),
                new IpCommunityPair("10.107.2.6", "netman"),
                new IpCommunityPair("10.107.2.20", "netman"),
                new IpCommunityPair("10.10.0.42", "netman"),
                new IpCommunityPair("10.107.2.3", "netman"),
                new IpCommunityPair("10.107.2.4", "netman"),
                new IpCommunityPair("10.107.2.5", "netman"),
                new IpCommunityPair("10.107.15.2", "netman"),
                new IpCommunityPair("10.107.15.7", "netman"),
                new IpCommunityPair("10.107.15.197", "netman"),
                new IpCommunityPair("10.107.15.107", "netman"),
                new IpCommunityPair("10.107.15.117", "netman"),
                new IpCommunityPair("10.107.15.187", "netman"),
                new IpCommunityPair("10.107.15.137", "netman"),
                new IpCommunityPair("10.107.2.10", "netman"),
                new IpCommunityPair("10.107.2.11", "netman"),
                new IpCommunityPair("10.107.2.12", "netman"),
                new IpCommunityPair("10.107.3.30", "netman"),
                new IpCommunityPair("10.107.2.31", "netman"),
                new IpCommunityPair("10.107.2.32", "netman"),
                new IpCommunityPair("10.107.3.40", "netman"),
                new IpCommunityPair("10.107.2.41", "netman"),
                new IpCommunityPair("10.107.2.42", "netman"),
                new IpCommunityPair("10.107.3.7", "netman"),
                new IpCommunityPair("10.107.3.8", "netman"),
                new IpCommunityPair("10.105.1.4", "netman"),
                new IpCommunityPair("10.105.2.4", "netman"),
                new IpCommunityPair("10.105.3.4", "netman"),
                new IpCommunityPair("10.105.4.4", "netman"),
                new IpCommunityPair("10.105.5.4", "netman"),
                new IpCommunityPair("10.105.6.4", "netman"),
                new IpCommunityPair("10.105.9.4", "netman"),
                new IpCommunityPair("10.105.10.4", "netman"),
                new IpCommunityPair("10.105.11.4", "netman"),
                new IpCommunityPair("10.105.12.4", "netman"),
                new IpCommunityPair("10.105.13.4", "netman"),
                new IpCommunityPair("10.105.14.4", "netman"),
                new IpCommunityPair("10.105.15.4", "netman"),
                new IpCommunityPair("10.200.1.4", "netman"),
                new IpCommunityPair("10.200.2.4", "netman"),
                new IpCommunityPair("10.200.3.4", "netman"),
                new IpCommunityPair("10.200.4.4", "netman"),
                new IpCommunityPair("10.200.5.4", "netman"),
                new IpCommunityPair("10.200.6.4", "netman"),
                new IpCommunityPair("10.200.7.4", "netman"),
                new IpCommunityPair("10.200.8.4", "netman"),
                new IpCommunityPair("10.107.2.106", "netman"),
                new IpCommunityPair("10.10.0.31", "netman"),
                new IpCommunityPair("10.107.2.103", "netman"),
                new IpCommunityPair("10.107.3.104", "netman"),
                new IpCommunityPair("10.107.2.105", "netman"),
                new IpCommunityPair("10.107.15.102", "netman"),
                new IpCommunityPair("10.107.2.107", "netman")
            };
            // Returns the local list itself rather than a copy or a read-only wrapper. The caller
            // owns it outright and may change it freely, because no other reference to this list
            // is kept.
            return devices;
        }
    }
}
