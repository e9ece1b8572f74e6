using System;
using System.Threading;
using Thrift;
using Thrift.Server;
using Thrift.Transport;
using NmsToolsComm.Thrift;
using WmuxCommonCS;

namespace BraneRex
{
    /// <summary>
    /// The tools program's ToolsActService server: launch requests (StarterParams) that arrive on the
    /// port go to the handler (the shell, ShellViewModel.ShowApplication). It serves on its own
    /// thread until Stop.
    /// </summary>
    public static class ToolsActServer
    {
        public static TServer Start(ToolsActService.Iface handler, int port)
        {
            // Start Thread for SNMPc application
            TProcessor actualProcessor = new ToolsActService.Processor(handler);
            TServerTransport serverTransport = new TServerSocket(port, 1000);
            /*You have to create a TServer instance that aggregates the processor reference plus the stream reference.
             * You are free to pick the implementation of TServer.
             * Note: TThreadPoolServer is a bit more conceptual than others, so I choose to start with TSimpleServer.
             * Take this one for granted.*/
            var server = new TSimpleServer(actualProcessor, serverTransport);

            var serviceThread = new Thread(() =>
                                           {
                                               try
                                               {
                                                   server.Serve();
                                               }
                                               catch (System.Exception ex)
                                               {
                                                   ErrorLogger.addToLog(ex.Message, ex.StackTrace);
                                               }
                                           }) { IsBackground = true };
            serviceThread.Start();
            return server;
        }
    }
}
