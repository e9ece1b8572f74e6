/*
 * Checks that the link adapter's asynchronous events hand table walks and multi-requests back to
 * the code that subscribed to them. Each test subscribes a handler to an event of
 * Link.LinkManager.CLAdapter, starts the request, waits up to ten seconds on a ManualResetEvent
 * that the handler sets, and unsubscribes in a finally block so that no handler outlives its test.
 * The class shares one LoggedIn fixture session. The handlers copy the event's dictionary before
 * they signal, so the assertions read their own copy of the answer.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using WmuxBusinessLogic;
using WmuxCommonCS;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// 012's adapter, as 019 creates it at a link login (BusinessLogicTests.LoggedIn, three
    /// rows a table), hands the table walks and multi-requests of 019's models back to their callers.
    /// </summary>
    [Collection("Caliburn IoC")]
    public class AdapterAnswersTests : IClassFixture<BusinessLogicTests.LoggedIn>
    {
        private readonly BusinessLogicTests.LoggedIn _session;

        public AdapterAnswersTests(BusinessLogicTests.LoggedIn session)
        {
            _session = session;
            // xUnit builds a new instance of the class for every test while sharing the fixture,
            // so this runs before each test, and any login error fails each of them here.
            session.UseServices();
            Assert.Null(session.LoginError);
        }

        [Fact]
        public void PerformanceMonitorInterfacesWalkComesBack()
        {
            // The walk must start from constructing the model alone, because the model is disposed
            // straight away.
            Dictionary<int, SNMPVariables> rows = Walked(GlobalConsts.eQueryStages.GET_TABLE_CPM, () => new CPerformanceMonitorModel2000().Dispose());
            Assert.Equal(3, rows.Count);
        }

        [Fact]
        public void ActiveAlarmsWalkComesBackToTheActiveAlarmsForm()
        {
            // 011 frmActiveAlarms.TableResponse takes the table of eQueryStage_ActiveAlarmsTable.
            Dictionary<int, SNMPVariables> rows = Walked(GlobalConsts.eQueryStages.eQueryStage_ActiveAlarmsTable,
                () => new CActiveAlarmsModel().GetActiveAlarmsTableAsynch(GlobalConsts.eCommunityType.LocalCommunity));
            Assert.Equal(3, rows.Count);
            // The row with key 1 must hold four variables.
            Assert.Equal(4, rows[1].Count);
        }

        [Fact]
        public void PerformanceMonitorMultiRequestComesBack()
        {
            Dictionary<int, SNMPVariables> packets = null;
            var answered = new ManualResetEvent(false);
            // Unlike the handler in Walked, this one does not filter on QueryStage, so any
            // multi-request answer ends the wait.
            EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>> handler = (s, e) =>
            {
                packets = new Dictionary<int, SNMPVariables>(e.MessageData);
                answered.Set();
            };
            // The handler is attached before GetMultiRequest so that an answer arriving quickly is
            // not missed.
            Link.LinkManager.CLAdapter.MultiRequestsResponse += handler;
            try
            {
                // As 019 CPMModelBase.SendGetPMPacketsRequest asks for the counters.
                Assert.True(Link.LinkManager.CLAdapter.GetMultiRequest(new SSNMPMultiCommunication
                {
                    ListOfRequests = new Dictionary<int, List<string>> { { 0, new List<string> { "sysLocation|0" } }, { 1, new List<string> { "winlink1000OduAdmLinkName|0" } } },
                    CommunityType = GlobalConsts.eCommunityType.LocalCommunity,
                    QueryStage = GlobalConsts.eQueryStages.GET_PM,
                    BLType = GlobalConsts.eBusinessLogicTypes.BLTypeCPM
                }));
                Assert.True(answered.WaitOne(10000), "multi-request answered");
            }
            finally
            {
                Link.LinkManager.CLAdapter.MultiRequestsResponse -= handler;
            }
            // Keys follow ListOfRequests: packet 0 answers the request for sysLocation and packet
            // 1 answers the request for winlink1000OduAdmLinkName.
            Assert.Equal("Site A", packets[0][0].Value);
            Assert.Equal("Link 7", packets[1][0].Value);
        }

        /// <summary>
        /// Subscribes to TableAsynchResponse, runs start, and returns a copy of the first table
        /// whose QueryStage equals stage. It fails the test if no such table arrives within ten
        /// seconds.
        /// </summary>
        private static Dictionary<int, SNMPVariables> Walked(GlobalConsts.eQueryStages stage, Action start)
        {
            Dictionary<int, SNMPVariables> rows = null;
            var walked = new ManualResetEvent(false);
            EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>> handler = (s, e) =>
            {
                // Answers for other stages, for example from other models on the same adapter, are
                // skipped, and the wait goes on.
                if (e.QueryStage != stage) return;
                rows = new Dictionary<int, SNMPVariables>(e.MessageData);
                walked.Set();
            };
            Link.LinkManager.CLAdapter.TableAsynchResponse += handler;
            try
            {
                start();
                Assert.True(walked.WaitOne(10000), "table walk answered");
            }
            finally
            {
                Link.LinkManager.CLAdapter.TableAsynchResponse -= handler;
            }
            // This return is reached only after the handler has assigned rows and set the event,
            // so rows is not null here.
            return rows;
        }
    }
}
