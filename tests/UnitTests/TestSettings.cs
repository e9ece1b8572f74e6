using Xunit;

// The parts keep process-wide state (Caliburn's IoC, the error logger, the SNMP adapters' sockets):
// test classes run one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]
