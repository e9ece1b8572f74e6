using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Runtime.Serialization;
using Caliburn.Micro;
using LogoFX.Infra.MarkupExtensions;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxLogin;
using WmuxLogin.Shell.ViewModels;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// The main program's start (004 PelveTroBootstrapper), below WPF: its own Configure and
    /// OnConfigure fill the Caliburn container, from which IoC hands out the runtime settings and the
    /// root view model; and the settings' state as OnExit saves it and the next OnStartup loads it.
    /// Under Mono the bootstrapper's constructor (it hooks WPF's Application) and 019's RuntimeSettings
    /// (WPF colours) cannot run: the bootstrapper is made without its constructor and the settings are
    /// a stand-in.
    /// </summary>
    [Collection("Caliburn IoC")]
    public class MainProgramStartTests : IDisposable
    {
        private readonly Func<Type, string, object> _previousGetInstance = IoC.GetInstance;

        public void Dispose()
        {
            IoC.GetInstance = _previousGetInstance;
        }

        [Fact]
        public void OnConfigureResolvesTheSettingsAndTheRootViewModel()
        {
            var bootstrapper = (PelveTroBootstrapper)FormatterServices.GetUninitializedObject(typeof(PelveTroBootstrapper));
            const BindingFlags own = BindingFlags.Instance | BindingFlags.NonPublic;
            typeof(SimpleBootstrapper<PelveTroViewModel>).GetMethod("Configure", own).Invoke(bootstrapper, null);
            MethodInfo getInstance = typeof(SimpleBootstrapper<PelveTroViewModel>).GetMethod("GetInstance", own);
            IoC.GetInstance = (type, key) => getInstance.Invoke(bootstrapper, new object[] { type, key });
            var settings = BusinessLogicTests.Fake.Of<IRuntimeSettings>();
            bootstrapper.RuntimeSettings = settings; // what OnStartup loads

            Assert.Same(settings, IoC.Get<IRuntimeSettings>());
            Assert.Same(IoC.Get<PelveTroViewModel>(), IoC.Get<PelveTroViewModel>());
        }

        [Fact]
        public void TheSettingsOnExitSavesAreReadOnTheNextStart()
        {
            var saved = new Dictionary<string, object> { { "DefaultView", default(GlobalConsts.MainDefaultViewOption) } };
            using (var props = new MemoryStream())
            {
                ElementStateOperations.Store("PersistentProps", saved);
                ElementStateOperations.Save(props);
                props.Position = 0;
                var loaded = new Dictionary<string, object>();
                ElementStateOperations.Load(props);
                ElementStateOperations.Load("PersistentProps", loaded);
                Assert.Equal(default(GlobalConsts.MainDefaultViewOption), loaded["DefaultView"]);
            }
        }
    }
}
