using System.Configuration;
using System.Reflection;

namespace System.Runtime.CompilerServices { sealed class ModuleInitializerAttribute : Attribute { } }

namespace Welralix.Tests
{
    // The test host runs the tests in its own AppDomain, whose config is the host's (testhost.*.exe.config), not
    // this assembly's App.config.
    // Before any test, Mono's configuration system (ClientConfigurationSystem) is pointed at this assembly's config.
    static class Configuracao
    {
        [System.Runtime.CompilerServices.ModuleInitializer]
        internal static void Iniciar()
        {
            object sistema = typeof(ConfigurationManager).GetField("configSystem", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
            sistema.GetType().GetField("cfg", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(sistema, ConfigurationManager.OpenExeConfiguration(typeof(Configuracao).Assembly.Location));
        }
    }
}
