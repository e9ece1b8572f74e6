// Stands in for namespaces of the LogoFX library that the parts import but take no member from
// (LogoFX.Core, LogoFX.Client.*, LogoFX.Caliburn.Micro, ...). A namespace exists in an assembly only
// through a type, so each holds one empty public marker class; nothing calls them.
// LogoFX.Client.StateMachine.Passive(.Utils): only 008 RestoreStateMachine.cs imports them; the
// passive state machine types that the parts use (PassiveStateMachine, State, Transition, ...) are
// the project's own code in namespace WmuxDALCommon (see ActionCollection.cs there), not LogoFX's.

namespace LogoFX.Core { public static class CoreNamespace { } }
namespace LogoFX.Core.Extensions { public static class CoreExtensionsNamespace { } }
namespace LogoFX.Client.Core { public static class ClientCoreNamespace { } }
namespace LogoFX.Client.Core.Server { public static class ClientCoreServerNamespace { } }
namespace LogoFX.Client.Mvvm.ViewModel { public static class ViewModelNamespace { } }
namespace LogoFX.Client.Mvvm.ViewModel.Messages { public static class MessagesNamespace { } }
namespace LogoFX.Client.Mvvm.ViewModel.Contracts { public static class ContractsNamespace { } }
namespace LogoFX.Client.Mvvm.Command { public static class CommandNamespace { } }
namespace LogoFX.Client.StateMachine.Passive { public static class PassiveNamespace { } }
namespace LogoFX.Client.StateMachine.Passive.Utils { public static class UtilsNamespace { } }
namespace LogoFX.Caliburn.Micro { public static class CaliburnMicroNamespace { } }
namespace LogoFX.Infra.MarkupExtensions { public static class MarkupExtensionsNamespace { } }
namespace LogoFX.Infra.Interfaces { public static class InfraInterfacesNamespace { } }
namespace LogoFX.Interfaces { public static class InterfacesNamespace { } }
namespace LogoFX.Data.UnitOfWork { public static class UnitOfWorkNamespace { } }
