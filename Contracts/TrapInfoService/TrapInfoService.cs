// Contract code for TrapInfo.thrift (service TrapInfoService), in the shape of the Thrift C#
// generator: Iface, Client (synchronous calls over a TProtocol), Processor (reads a call,
// runs it on the Iface, writes the reply), and the args/result structs of each method.
using System;
using System.Collections.Generic;
using System.IO;
using Thrift;
using Thrift.Protocol;
using Thrift.Transport;

namespace TrapInfo.Thrift
{
    public partial class TrapInfoService
    {
        /// <summary>
        /// Client implements this interface on the calling side, and the handler handed to
        /// Processor implements it on the serving side.
        /// </summary>
        public interface Iface
        {
            Status UpdateNMSTrapService(TrapInfo trapInfo);
            void UpdateDestinationPort(int port);
            int GetVersion();
        }

        public class Client : Iface
        {
            private readonly TProtocol iprot_;
            private readonly TProtocol oprot_;
            /// <summary>
            /// One counter serves all three methods. For example, calling GetVersion and then
            /// UpdateDestinationPort sends ids 1 and 2.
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
            /// Each public method sends its call and then reads the reply on the same protocol
            /// pair, so calls must not overlap.
            /// </summary>
            public Status UpdateNMSTrapService(TrapInfo trapInfo)
            {
                send_UpdateNMSTrapService(trapInfo);
                return recv_UpdateNMSTrapService();
            }

            public void send_UpdateNMSTrapService(TrapInfo trapInfo)
            {
                oprot_.WriteMessageBegin(new TMessage("UpdateNMSTrapService", TMessageType.Call, ++seqid_));
                new UpdateNMSTrapService_args { TrapInfo = trapInfo }.Write(oprot_);
                oprot_.WriteMessageEnd();
                // Flushing puts the call on the transport before recv blocks.
                oprot_.Transport.Flush();
            }

            public Status recv_UpdateNMSTrapService()
            {
                // When the server sent an Exception message instead of a reply, ReadReplyBegin
                // throws it here.
                ReadReplyBegin();
                var result = new UpdateNMSTrapService_result();
                result.Read(iprot_);
                iprot_.ReadMessageEnd();
                // The success flag is set only when Read found field 0 with type I32. A reply
                // without that field raises MissingResult instead of returning the default ERROR.
                if (result.__isset.success) return result.Success;
                throw new TApplicationException(TApplicationException.ExceptionType.MissingResult, "UpdateNMSTrapService failed: unknown result");
            }

            public void UpdateDestinationPort(int port)
            {
                send_UpdateDestinationPort(port);
                recv_UpdateDestinationPort();
            }

            public void send_UpdateDestinationPort(int port)
            {
                oprot_.WriteMessageBegin(new TMessage("UpdateDestinationPort", TMessageType.Call, ++seqid_));
                // The port is always written, including 0.
                new UpdateDestinationPort_args { Port = port }.Write(oprot_);
                oprot_.WriteMessageEnd();
                oprot_.Transport.Flush();
            }

            public void recv_UpdateDestinationPort()
            {
                ReadReplyBegin();
                // The void result carries nothing, so it is only consumed.
                new UpdateDestinationPort_result().Read(iprot_);
                iprot_.ReadMessageEnd();
            }

            public int GetVersion()
            {
                send_GetVersion();
                return recv_GetVersion();
            }

            public void send_GetVersion()
            {
                oprot_.WriteMessageBegin(new TMessage("GetVersion", TMessageType.Call, ++seqid_));
                // GetVersion takes no arguments; its args struct is just the stop marker.
                new GetVersion_args().Write(oprot_);
                oprot_.WriteMessageEnd();
                oprot_.Transport.Flush();
            }

            public int recv_GetVersion()
            {
                ReadReplyBegin();
                var result = new GetVersion_result();
                result.Read(iprot_);
                iprot_.ReadMessageEnd();
                // A value of 0 counts as a result once the flag is set; only a missing field 0
                // leads to the exception.
                if (result.__isset.success) return result.Success;
                throw new TApplicationException(TApplicationException.ExceptionType.MissingResult, "GetVersion failed: unknown result");
            }

            /// <summary>Reads the reply header; a server-side error arrives as TApplicationException.</summary>
            private void ReadReplyBegin()
            {
                // On a normal reply this leaves iprot positioned at the result struct for the
                // caller to read. The reply's name and sequence id are not looked at.
                var msg = iprot_.ReadMessageBegin();
                if (msg.Type == TMessageType.Exception)
                {
                    var x = TApplicationException.Read(iprot_);
                    iprot_.ReadMessageEnd();
                    throw x;
                }
            }
        }

        public class Processor : TProcessor
        {
            protected delegate void ProcessFunction(int seqid, TProtocol iprot, TProtocol oprot);

            private readonly Iface iface_;
            /// <summary>
            /// Maps each of the three method names to its handler, and the constructor fills all
            /// three entries. The field is protected so that a subclass can register more.
            /// </summary>
            protected Dictionary<string, ProcessFunction> processMap_ = new Dictionary<string, ProcessFunction>();

            public Processor(Iface iface)
            {
                iface_ = iface;
                processMap_["UpdateNMSTrapService"] = UpdateNMSTrapService_Process;
                processMap_["UpdateDestinationPort"] = UpdateDestinationPort_Process;
                processMap_["GetVersion"] = GetVersion_Process;
            }

            /// <summary>
            /// Handles one message per call and returns false only on IOException. Any other
            /// exception, including a rethrown TTransportException, propagates to the caller.
            /// </summary>
            public bool Process(TProtocol iprot, TProtocol oprot)
            {
                try
                {
                    var msg = iprot.ReadMessageBegin();
                    ProcessFunction fn;
                    processMap_.TryGetValue(msg.Name, out fn);
                    if (fn == null)
                    {
                        // The unknown call's arguments are skipped and the message ended so the
                        // stream stays aligned. The client then gets an UnknownMethod error with
                        // its own sequence id.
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

            public void UpdateNMSTrapService_Process(int seqid, TProtocol iprot, TProtocol oprot)
            {
                // Reading the arguments happens outside Run, so a malformed argument struct is not
                // reported to the client as InternalError.
                var args = new UpdateNMSTrapService_args();
                args.Read(iprot);
                iprot.ReadMessageEnd();
                // The result is created before Run so that the lambda can assign Success. That
                // setter raises the flag, so Write then sends field 0 even when the value is
                // ERROR.
                var result = new UpdateNMSTrapService_result();
                // When Run returns false, the Exception message has already been written and
                // flushed, so no Reply follows.
                if (!Run(oprot, "UpdateNMSTrapService", seqid, () => result.Success = iface_.UpdateNMSTrapService(args.TrapInfo))) return;
                oprot.WriteMessageBegin(new TMessage("UpdateNMSTrapService", TMessageType.Reply, seqid));
                result.Write(oprot);
                oprot.WriteMessageEnd();
                oprot.Transport.Flush();
            }

            public void UpdateDestinationPort_Process(int seqid, TProtocol iprot, TProtocol oprot)
            {
                var args = new UpdateDestinationPort_args();
                args.Read(iprot);
                iprot.ReadMessageEnd();
                // If field 1 was missing, Port keeps its default of 0 and the handler receives 0.
                if (!Run(oprot, "UpdateDestinationPort", seqid, () => iface_.UpdateDestinationPort(args.Port))) return;
                oprot.WriteMessageBegin(new TMessage("UpdateDestinationPort", TMessageType.Reply, seqid));
                new UpdateDestinationPort_result().Write(oprot);
                oprot.WriteMessageEnd();
                oprot.Transport.Flush();
            }

            public void GetVersion_Process(int seqid, TProtocol iprot, TProtocol oprot)
            {
                // The empty args struct is consumed whole, fields and all.
                new GetVersion_args().Read(iprot);
                iprot.ReadMessageEnd();
                var result = new GetVersion_result();
                // If the handler throws, no Reply is written; the client gets the InternalError
                // from Run.
                if (!Run(oprot, "GetVersion", seqid, () => result.Success = iface_.GetVersion())) return;
                oprot.WriteMessageBegin(new TMessage("GetVersion", TMessageType.Reply, seqid));
                result.Write(oprot);
                oprot.WriteMessageEnd();
                oprot.Transport.Flush();
            }

            /// <summary>Runs the handler; if it throws, the client gets an InternalError instead of a reply.</summary>
            private static bool Run(TProtocol oprot, string name, int seqid, Action handler)
            {
                // The handler is run here, and it must be the only place in its process method
                // that calls into the Iface.
                try
                {
                    handler();
                    return true;
                }
                catch (TTransportException)
                {
                    // A TTransportException is not an IOException, so it passes through Process's
                    // catch to the server loop.
                    throw;
                }
                catch (Exception ex)
                {
                    // The handler's exception message becomes the text of the InternalError that
                    // the client's ReadReplyBegin throws.
                    WriteException(oprot, name, seqid, new TApplicationException(
                        TApplicationException.ExceptionType.InternalError, ex.Message));
                    return false;
                }
            }

            /// <summary>
            /// Writes an Exception message under the caller's sequence id and flushes it
            /// immediately.
            /// </summary>
            private static void WriteException(TProtocol oprot, string name, int seqid, TApplicationException x)
            {
                oprot.WriteMessageBegin(new TMessage(name, TMessageType.Exception, seqid));
                x.Write(oprot);
                oprot.WriteMessageEnd();
                oprot.Transport.Flush();
            }
        }

        public partial class UpdateNMSTrapService_args
        {
            /// <summary>
            /// A null TrapInfo sends an empty args struct, and the server handler then receives
            /// null.
            /// </summary>
            public TrapInfo TrapInfo { get; set; }

            public void Read(TProtocol iprot)
            {
                iprot.ReadStructBegin();
                while (true)
                {
                    var field = iprot.ReadFieldBegin();
                    if (field.Type == TType.Stop) break;
                    // Field 1 must be a struct; anything else is skipped and leaves TrapInfo null.
                    if (field.ID == 1 && field.Type == TType.Struct)
                    {
                        TrapInfo = new TrapInfo();
                        TrapInfo.Read(iprot);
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
                oprot.WriteStructBegin(new TStruct("UpdateNMSTrapService_args"));
                if (TrapInfo != null)
                {
                    oprot.WriteFieldBegin(new TField("trapInfo", TType.Struct, 1));
                    TrapInfo.Write(oprot);
                    oprot.WriteFieldEnd();
                }
                oprot.WriteFieldStop();
                oprot.WriteStructEnd();
            }
        }

        public partial class UpdateNMSTrapService_result
        {
            /// <summary>
            /// The backing field starts at 0, which is ERROR. Reading Success before a value is set
            /// returns ERROR while the flag is still false.
            /// </summary>
            private Status _success;

            public Status Success
            {
                get { return _success; }
                set { __isset.success = true; _success = value; }
            }

            public Isset __isset;

            public struct Isset
            {
                public bool success;
            }

            public void Read(TProtocol iprot)
            {
                iprot.ReadStructBegin();
                while (true)
                {
                    var field = iprot.ReadFieldBegin();
                    if (field.Type == TType.Stop) break;
                    // The int is cast to Status without a range check. For example, 1 reads as
                    // ADDED, which is the same value as Success, and 7 becomes an unnamed Status.
                    if (field.ID == 0 && field.Type == TType.I32) Success = (Status)iprot.ReadI32();
                    else TProtocolUtil.Skip(iprot, field.Type);
                    iprot.ReadFieldEnd();
                }
                iprot.ReadStructEnd();
            }

            public void Write(TProtocol oprot)
            {
                oprot.WriteStructBegin(new TStruct("UpdateNMSTrapService_result"));
                // The success field is written only when flagged, which lets the client tell a
                // missing result apart from ERROR.
                if (__isset.success)
                {
                    oprot.WriteFieldBegin(new TField("Success", TType.I32, 0));
                    oprot.WriteI32((int)Success);
                    oprot.WriteFieldEnd();
                }
                oprot.WriteFieldStop();
                oprot.WriteStructEnd();
            }
        }

        public partial class UpdateDestinationPort_args
        {
            /// <summary>
            /// Port has no isset flag, so it always holds a value, 0 by default.
            /// </summary>
            public int Port { get; set; }

            public void Read(TProtocol iprot)
            {
                iprot.ReadStructBegin();
                while (true)
                {
                    var field = iprot.ReadFieldBegin();
                    if (field.Type == TType.Stop) break;
                    if (field.ID == 1 && field.Type == TType.I32) Port = iprot.ReadI32();
                    else TProtocolUtil.Skip(iprot, field.Type);
                    iprot.ReadFieldEnd();
                }
                iprot.ReadStructEnd();
            }

            public void Write(TProtocol oprot)
            {
                oprot.WriteStructBegin(new TStruct("UpdateDestinationPort_args"));
                // Unlike the optional struct fields, the port is written unconditionally.
                oprot.WriteFieldBegin(new TField("port", TType.I32, 1));
                oprot.WriteI32(Port);
                oprot.WriteFieldEnd();
                oprot.WriteFieldStop();
                oprot.WriteStructEnd();
            }
        }

        /// <summary>Empty reply of a void method.</summary>
        public partial class UpdateDestinationPort_result
        {
            public void Read(TProtocol iprot)
            {
                // Skipping the struct consumes the empty reply whatever it contains.
                TProtocolUtil.Skip(iprot, TType.Struct);
            }

            public void Write(TProtocol oprot)
            {
                oprot.WriteStructBegin(new TStruct("UpdateDestinationPort_result"));
                oprot.WriteFieldStop();
                oprot.WriteStructEnd();
            }
        }

        public partial class GetVersion_args
        {
            public void Read(TProtocol iprot)
            {
                // Skipping accepts and discards any fields the caller may have sent.
                TProtocolUtil.Skip(iprot, TType.Struct);
            }

            public void Write(TProtocol oprot)
            {
                oprot.WriteStructBegin(new TStruct("GetVersion_args"));
                oprot.WriteFieldStop();
                oprot.WriteStructEnd();
            }
        }

        public partial class GetVersion_result
        {
            /// <summary>
            /// The backing field defaults to 0, but the __isset flag shows whether 0 was really
            /// received.
            /// </summary>
            private int _success;

            public int Success
            {
                get { return _success; }
                set { __isset.success = true; _success = value; }
            }

            public Isset __isset;

            public struct Isset
            {
                public bool success;
            }

            public void Read(TProtocol iprot)
            {
                iprot.ReadStructBegin();
                while (true)
                {
                    var field = iprot.ReadFieldBegin();
                    if (field.Type == TType.Stop) break;
                    // Only field 0 with type I32 sets the result; a field of any other type leaves
                    // the flag false.
                    if (field.ID == 0 && field.Type == TType.I32) Success = iprot.ReadI32();
                    else TProtocolUtil.Skip(iprot, field.Type);
                    iprot.ReadFieldEnd();
                }
                iprot.ReadStructEnd();
            }

            public void Write(TProtocol oprot)
            {
                oprot.WriteStructBegin(new TStruct("GetVersion_result"));
                // The field is written only after the handler's value has gone through the setter,
                // which happens inside Run.
                if (__isset.success)
                {
                    oprot.WriteFieldBegin(new TField("Success", TType.I32, 0));
                    oprot.WriteI32(Success);
                    oprot.WriteFieldEnd();
                }
                oprot.WriteFieldStop();
                oprot.WriteStructEnd();
            }
        }
    }
}
