using TrapInfo.Thrift;
using Xunit;

namespace UnitTests
{
    public class ThriftContractTests
    {
        // Each reply of the trap service (020) must land in the client branch (007) that means it.
        [Fact]
        public void TrapServiceRepliesMeanTheClientsStatuses()
        {
            Assert.Equal(Status.Success, Status.ADDED);
            Assert.Equal(Status.PublicUser, Status.OK);
            Assert.Equal(Status.UpdateUser, Status.UPDATED);
            Assert.DoesNotContain(Status.ERROR, new[] { Status.Success, Status.PublicUser, Status.UpdateUser });
        }
    }
}
