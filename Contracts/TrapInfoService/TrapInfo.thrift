// RPC between the manager (007 WinSnmpHelper, client) and the trap service (020 NMSTrapService,
// server) on 127.0.0.1:9024 (020 takes another port as its third start argument).
// The C# beside this file is written in the shape the old C# generator made
// (namespace csharp, synchronous Iface/Client/Processor).

namespace csharp TrapInfo.Thrift
namespace netstd TrapInfo.Thrift

// Result of UpdateNMSTrapService. The server (020) uses the upper-case names, the client (007)
// the others; each client name is an alias of the server value that means the same:
//   ADDED   - the user was new and is added      = Success    ("user added")
//   OK      - the user is there, unchanged       = PublicUser ("parameters updated")
//   UPDATED - the user's password/protocols set  = UpdateUser ("parameters updated")
//   ERROR   - not registered; 007 has no name for it and falls to its default branch.
enum Status {
  ERROR = 0,
  ADDED = 1,
  OK = 2,
  UPDATED = 3,
  Success = 1,
  PublicUser = 2,
  UpdateUser = 3
}

// SNMPv3 trap user. AuthProtocol: "md5" | "sha1"; PrivProtocol: "des" | "aes128" (any case;
// anything else falls back to md5 / des). One password serves for authentication and privacy.
struct TrapInfo {
  1: string User,
  2: string Password,
  3: string AuthProtocol,
  4: string PrivProtocol
}

service TrapInfoService {
  Status UpdateNMSTrapService(1: TrapInfo trapInfo),
  void UpdateDestinationPort(1: i32 port),
  i32 GetVersion()
}
