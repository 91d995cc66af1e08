/*
 * Checks how each subassembly class finds, builds and loads its proxy DLL by copying the class's
 * DLL to a fresh temporary folder and running its four public calls inside a separate AppDomain.
 * HostDomain does the copying, loading and reporting, and returns either the console text the
 * calls wrote or the chain of exception type names. SubassemblyTests arranges the proxy file and
 * the shared template beforehand, restores the template afterwards, and compares the report with
 * the expected text.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

// The tests change the template beside the host's executable, so they run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Subassembly.Tests
{
    /// <summary>Plays the host in a new AppDomain, where the subassembly's static constructor runs afresh.</summary>
    public class HostDomain : MarshalByRefObject
    {
        public string Place(string dll, string className)
        {
            // Console output in this domain is captured, so whatever the proxy calls write becomes
            // the return value that the tests compare.
            var output = new StringWriter();
            Console.SetOut(output);
            try
            {
                // The class is matched by its simple name, so its namespace is not assumed.
                var type = Assembly.LoadFrom(dll).GetTypes().First(t => t.Name == className);
                // Passing true lets Activator reach a non-public constructor. Creating the first
                // instance runs the static constructor, so its failures show up here as
                // TypeInitializationException.
                var subassembly = Activator.CreateInstance(type, true);
                foreach (var method in new[] { "GetLogicalNames", "GetInputParameters", "GetOutputParameters", "Draw" })
                    type.GetMethod(method).Invoke(subassembly, null);
                return output.ToString();
            }
            catch (Exception e)
            {
                // Joins the exception names from outermost to innermost with ">", dropping the
                // TargetInvocationException wrappers that reflection adds. For example,
                // TypeInitializationException wrapping FileNotFoundException gives
                // "TypeInitializationException>FileNotFoundException".
                string chain = "";
                for (var x = e; x != null; x = x.InnerException)
                    if (!(x is TargetInvocationException)) chain += (chain == "" ? "" : ">") + x.GetType().Name;
                return chain;
            }
        }

        /// <summary>Copies the subassembly DLL to a new folder, lets prepare put things beside it, and places it there.</summary>
        public static string PlaceCopy(string className, out string folder, Action<string> prepare = null)
        {
            string dll = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, className + ".dll");
            // Each call gets its own random folder, so one test's proxy is never found by another,
            // because the subassembly looks for its proxy beside its own DLL.
            folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(folder);
            File.Copy(dll, Path.Combine(folder, className + ".dll"));
            prepare?.Invoke(folder);
            // A new AppDomain per placement makes the static constructor run again and lets Unload
            // drop the loaded assemblies. ApplicationBase is the test folder, so HostDomain's
            // assembly can be resolved there.
            var domain = AppDomain.CreateDomain(className, null, new AppDomainSetup { ApplicationBase = AppDomain.CurrentDomain.BaseDirectory });
            try
            {
                var host = (HostDomain)domain.CreateInstanceAndUnwrap(typeof(HostDomain).Assembly.FullName, typeof(HostDomain).FullName);
                return host.Place(Path.Combine(folder, className + ".dll"), className);
            }
            finally { AppDomain.Unload(domain); }
        }
    }

    public class SubassemblyTests
    {
        /// <summary>
        /// This is the same path the subassembly reads, since Application.ExecutablePath resolves
        /// to the one test host process in both domains.
        /// </summary>
        static readonly string Template = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ProxyDllTemplate.tpl");

        public static readonly object[][] Classes =
        {
            new object[] { "Boordsteen_TYPE_III", "c8be7c5246b84dd89a9707c5fdf2e141", "13.2.460.0" },
            new object[] { "Boordsteen_TYPE_I", "b182559e61e1441791347e467e75f0fa", "13.2.549.0" },
            new object[] { "Boordsteen_TYPE_II", "8f3515e9230e4c08bf113351d5b0a847", "13.2.460.0" },
        };

        /// <summary>
        /// The expected output is one line per call, in the order GetLogicalNames,
        /// GetInputParameters, GetOutputParameters, Draw, each line reading "class xamlId version
        /// method".
        /// </summary>
        static string Calls(string className, string xamlId, string version) =>
            string.Concat(new[] { "GetLogicalNames", "GetInputParameters", "GetOutputParameters", "Draw" }
                .Select(m => className + " " + xamlId + " " + version + " " + m + Environment.NewLine));

        /// <summary>Runs test with the template beside the executable replaced by text, or taken away for null.</summary>
        static void WithTemplate(string text, Action test)
        {
            // The bytes and write time are put back in finally, so later tests still compare proxy
            // times against the original template time.
            byte[] original = File.ReadAllBytes(Template);
            DateTime time = File.GetLastWriteTime(Template);
            try
            {
                // Deleting first means a null text leaves no template at all.
                File.Delete(Template);
                if (text != null) File.WriteAllText(Template, text);
                test();
            }
            finally
            {
                File.WriteAllBytes(Template, original);
                File.SetLastWriteTime(Template, time);
            }
        }

        /// <summary>An unreadable proxy DLL beside the subassembly, as old as the template plus age.</summary>
        static Action<string> OldProxy(string xamlId, TimeSpan age) => folder =>
        {
            string proxy = Path.Combine(folder, xamlId + "_Proxy.dll");
            // The text "old" is not a valid assembly, so loading it fails with
            // BadImageFormatException; the content also shows whether the file was replaced.
            File.WriteAllText(proxy, "old");
            // With age zero the proxy's time equals the template's, so the proxy is kept; with
            // minus one hour it is older and gets rebuilt. Without a template the current time is
            // used.
            File.SetLastWriteTime(proxy, File.Exists(Template) ? File.GetLastWriteTime(Template) + age : DateTime.Now);
        };

        [Theory, MemberData(nameof(Classes))]
        public void PlacedByTheHost_CompilesTheProxyAndForwardsTheFourCalls(string className, string xamlId, string version)
        {
            Assert.Equal(Calls(className, xamlId, version), HostDomain.PlaceCopy(className, out string folder));
            Assert.True(File.Exists(Path.Combine(folder, xamlId + "_Proxy.dll")));
        }

        [Theory, MemberData(nameof(Classes))]
        public void ProxyNotOlderThanTheTemplate_IsKept(string className, string xamlId, string version)
        {
            // The equal-time proxy is loaded as it is, so the failure comes from InitializeMethods
            // wrapping the load error, and the file is left unchanged.
            Assert.Equal("TypeInitializationException>ApplicationException>BadImageFormatException", HostDomain.PlaceCopy(className, out string folder, OldProxy(xamlId, TimeSpan.Zero)));
            Assert.Equal("old", File.ReadAllText(Path.Combine(folder, xamlId + "_Proxy.dll")));
        }

        [Theory, MemberData(nameof(Classes))]
        public void ProxyOlderThanTheTemplate_IsCompiledAgain(string className, string xamlId, string version)
        {
            Assert.Equal(Calls(className, xamlId, version), HostDomain.PlaceCopy(className, out _, OldProxy(xamlId, TimeSpan.FromHours(-1))));
        }

        [Theory, MemberData(nameof(Classes))]
        public void ProxyWithoutTemplate_IsLoadedAsItIs(string className, string xamlId, string version)
        {
            // The first run compiles a working proxy into the folder named compiled; that proxy is
            // then copied beside a second copy of the subassembly while the template is gone.
            HostDomain.PlaceCopy(className, out string compiled);
            string proxy = xamlId + "_Proxy.dll";
            WithTemplate(null, () => Assert.Equal(Calls(className, xamlId, version),
                HostDomain.PlaceCopy(className, out _, folder => File.Copy(Path.Combine(compiled, proxy), Path.Combine(folder, proxy)))));
        }

        [Theory, MemberData(nameof(Classes))]
        public void NeitherProxyNorTemplate_TheTypeInitializerFails(string className, string xamlId, string version)
        {
            WithTemplate(null, () => Assert.Equal("TypeInitializationException>FileNotFoundException", HostDomain.PlaceCopy(className, out _)));
        }

        [Theory, MemberData(nameof(Classes))]
        public void TemplateThatDoesNotCompile_GivesApplicationException(string className, string xamlId, string version)
        {
            // Source that does not compile makes CompileCodes throw an ApplicationException with
            // no inner exception, so the chain ends there.
            WithTemplate("class {", () => Assert.Equal("TypeInitializationException>ApplicationException", HostDomain.PlaceCopy(className, out _)));
        }
    }
}
