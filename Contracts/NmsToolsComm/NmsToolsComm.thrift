// RPC of the tools launcher (015 RW_Tools) with itself: a running instance serves ToolsActService
// on port 9014 (015 ShellViewModel), and a second start (015 App) connects there to find it.
// The C# beside this file is written in the shape the old C# generator made
// (namespace csharp, synchronous Iface/Client/Processor).

namespace csharp NmsToolsComm.Thrift
namespace netstd NmsToolsComm.Thrift

// One device to work on (from the launch parameters, 005 ApiParams.DevicesAccess).
struct DevicesAccess {
  1: required string DeviceType,
  2: required string Ip,
  3: required i32 Port,
  4: required string Protocol,
  5: optional string ReadComunity,
  6: optional string WriteCommunity,
  7: optional string TrapCommunity,
  8: optional string AuthUsername,
  9: optional string AuthPassword,
  10: optional string AuthType,
  11: optional string EncryptUsername,
  12: optional string EncryptPassword,
  13: optional string EncryptType,
  14: optional string TrapUsername,
  15: optional string TrapPassword
}

// What to open: Feature is "backup" | "periodicBackup" | "swu" | "bulkBackup" | "restore" ...
struct StarterParams {
  1: required string Version,
  2: required string Feature,
  3: optional string ProxyIp,
  4: optional i32 ProxyPort,
  5: optional list<DevicesAccess> DevicesAccessList
}

service ToolsActService {
  // Opens the feature's window in the running instance.
  void ShowApplication(1: StarterParams starterParams)
}
