// Contract code for NmsToolsComm.thrift (service ToolsActService), in the shape of the Thrift C#
// generator: Iface, Client (synchronous calls over a TProtocol), Processor (reads a call, runs it
// on the Iface, writes the reply), and the args/result structs.
using System;
using System.Collections.Generic;
using System.IO;
using Thrift;
using Thrift.Protocol;
using Thrift.Transport;

namespace NmsToolsComm.Thrift
{
    public partial class ToolsActService
    {
        /// <summary>
        /// Both Client and the handler object passed to Processor implement this interface, so
        /// callers can use either one through it.
        /// </summary>
        public interface Iface
        {
            void ShowApplication(StarterParams starterParams);
        }

        public class Client : Iface
        {
            private readonly TProtocol iprot_;
            private readonly TProtocol oprot_;
            /// <summary>
            /// The sequence id is pre-incremented before each call, so the first call sends 1.
            /// </summary>
            private int seqid_;

            public Client(TProtocol prot) : this(prot, prot)
            {
            }

            public Client(TProtocol iprot, TProtocol oprot)
            {
                iprot_ = iprot;
                oprot_ = oprot;
            }

            /// <summary>
            /// The call is synchronous: send writes and flushes the call, then recv blocks until
            /// the reply arrives. All calls share one protocol pair and one counter, so each send
            /// must be followed by its recv before another call starts.
            /// </summary>
            public void ShowApplication(StarterParams starterParams)
            {
                send_ShowApplication(starterParams);
                recv_ShowApplication();
            }

            public void send_ShowApplication(StarterParams starterParams)
            {
                oprot_.WriteMessageBegin(new TMessage("ShowApplication", TMessageType.Call, ++seqid_));
                new ShowApplication_args { StarterParams = starterParams }.Write(oprot_);
                oprot_.WriteMessageEnd();
                // Flushing pushes the buffered call onto the transport before recv blocks waiting
                // for the reply.
                oprot_.Transport.Flush();
            }

            public void recv_ShowApplication()
            {
                var msg = iprot_.ReadMessageBegin();
                // An Exception message carries a TApplicationException instead of a result. It is
                // read and the message ended before the throw, so the next reply starts at a clean
                // position.
                if (msg.Type == TMessageType.Exception)
                {
                    var x = TApplicationException.Read(iprot_);
                    iprot_.ReadMessageEnd();
                    throw x;
                }
                // A void method's result has no fields, so reading it just consumes the struct.
                new ShowApplication_result().Read(iprot_);
                iprot_.ReadMessageEnd();
            }
        }

        public class Processor : TProcessor
        {
            protected delegate void ProcessFunction(int seqid, TProtocol iprot, TProtocol oprot);

            private readonly Iface iface_;
            /// <summary>
            /// Maps each method name to its handler. The field is protected so that a subclass can
            /// register more entries.
            /// </summary>
            protected Dictionary<string, ProcessFunction> processMap_ = new Dictionary<string, ProcessFunction>();

            public Processor(Iface iface)
            {
                iface_ = iface;
                processMap_["ShowApplication"] = ShowApplication_Process;
            }

            /// <summary>
            /// Handles exactly one incoming message per call. It returns false only on IOException,
            /// which signals the server loop to stop. Any other exception, such as a
            /// TProtocolException from reading the arguments, propagates to the caller.
            /// </summary>
            public bool Process(TProtocol iprot, TProtocol oprot)
            {
                try
                {
                    var msg = iprot.ReadMessageBegin();
                    ProcessFunction fn;
                    // For an unknown name, TryGetValue leaves fn null.
                    processMap_.TryGetValue(msg.Name, out fn);
                    if (fn == null)
                    {
                        // The unread arguments are skipped and the message ended so the next
                        // message starts aligned. The client then gets an UnknownMethod error
                        // under its own sequence id.
                        TProtocolUtil.Skip(iprot, TType.Struct);
                        iprot.ReadMessageEnd();
                        WriteException(oprot, msg.Name, msg.SeqID, new TApplicationException(
                            TApplicationException.ExceptionType.UnknownMethod, "Invalid method name: '" + msg.Name + "'"));
                        return true;
                    }
                    fn(msg.SeqID, iprot, oprot);
                }
                catch (IOException)
                {
                    return false;
                }
                return true;
            }

            public void ShowApplication_Process(int seqid, TProtocol iprot, TProtocol oprot)
            {
                // The arguments are read and the message ended before the handler runs, so the
                // handler never touches iprot.
                var args = new ShowApplication_args();
                args.Read(iprot);
                iprot.ReadMessageEnd();
                try
                {
                    // If the call arrived without field 1, StarterParams is null here and is
                    // passed on unchanged.
                    iface_.ShowApplication(args.StarterParams);
                }
                catch (TTransportException)
                {
                    // Transport failures are rethrown rather than reported, because a reply could
                    // not be written over a broken transport anyway.
                    throw;
                }
                catch (Exception ex)
                {
                    // The client gets an InternalError instead of a reply.
                    WriteException(oprot, "ShowApplication", seqid, new TApplicationException(
                        TApplicationException.ExceptionType.InternalError, ex.Message));
                    return;
                }
                // The reply echoes the caller's sequence id.
                oprot.WriteMessageBegin(new TMessage("ShowApplication", TMessageType.Reply, seqid));
                new ShowApplication_result().Write(oprot);
                oprot.WriteMessageEnd();
                oprot.Transport.Flush();
            }

            /// <summary>
            /// Writes an Exception message whose body is the TApplicationException, then flushes.
            /// The client's recv turns it back into a thrown exception.
            /// </summary>
            private static void WriteException(TProtocol oprot, string name, int seqid, TApplicationException x)
            {
                oprot.WriteMessageBegin(new TMessage(name, TMessageType.Exception, seqid));
                x.Write(oprot);
                oprot.WriteMessageEnd();
                oprot.Transport.Flush();
            }
        }

        public partial class ShowApplication_args
        {
            /// <summary>
            /// This property has no isset flag; Write leaves the field out only when it is null.
            /// </summary>
            public StarterParams StarterParams { get; set; }

            public void Read(TProtocol iprot)
            {
                iprot.ReadStructBegin();
                while (true)
                {
                    var field = iprot.ReadFieldBegin();
                    if (field.Type == TType.Stop) break;
                    if (field.ID == 1 && field.Type == TType.Struct)
                    {
                        StarterParams = new StarterParams();
                        // The nested Read throws a TProtocolException when Version or Feature is
                        // missing. That exception escapes Process, because the only catch there is
                        // for IOException.
                        StarterParams.Read(iprot);
                    }
                    else
                    {
                        TProtocolUtil.Skip(iprot, field.Type);
                    }
                    iprot.ReadFieldEnd();
                }
                iprot.ReadStructEnd();
            }

            public void Write(TProtocol oprot)
            {
                oprot.WriteStructBegin(new TStruct("ShowApplication_args"));
                // A null StarterParams sends an empty args struct.
                if (StarterParams != null)
                {
                    oprot.WriteFieldBegin(new TField("starterParams", TType.Struct, 1));
                    StarterParams.Write(oprot);
                    oprot.WriteFieldEnd();
                }
                oprot.WriteFieldStop();
                oprot.WriteStructEnd();
            }
        }

        /// <summary>Empty reply of the void method.</summary>
        public partial class ShowApplication_result
        {
            public void Read(TProtocol iprot)
            {
                // Skipping as a struct consumes the whole result, including any fields it happens
                // to contain.
                TProtocolUtil.Skip(iprot, TType.Struct);
            }

            public void Write(TProtocol oprot)
            {
                // The struct holds only the stop marker, because the method returns nothing.
                oprot.WriteStructBegin(new TStruct("ShowApplication_result"));
                oprot.WriteFieldStop();
                oprot.WriteStructEnd();
            }
        }
    }
}
