/*
 * Makes sure a compiled proxy assembly exists beside this assembly, then loads it through
 * reflection the first time the class is used. The static constructor rebuilds the DLL from a
 * template in the host executable's folder when the DLL is missing or older than the template. It
 * then stores one proxy instance and four of its methods in static fields that every wrapper
 * instance shares. The public methods forward to those with no arguments and drop any return
 * value. Compile and load errors surface as an ApplicationException from the type initializer.
 */
using System;
using System.CodeDom.Compiler;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.CSharp;

namespace Subassembly
{
    internal class Boordsteen_TYPE_III
    {
        /// <summary>
        /// The single proxy object shared by every wrapper instance, so any state it keeps is
        /// common to all of them.
        /// </summary>
        private static object _subassemblyProxy;
        private static MethodInfo _DrawMethod;
        private static MethodInfo _GetLogicalNamesMethod;
        private static MethodInfo _GetInputParametersMethod;
        private static MethodInfo _GetOutputParametersMethod;

        static Boordsteen_TYPE_III()
        {
            _subassemblyProxy = null;
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;

            string assemblyDirectory = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            // The proxy DLL is looked for beside this assembly, but the template is looked for
            // beside the host executable, and these can be different folders.
            string proxyDllPath = Path.Combine(assemblyDirectory, "c8be7c5246b84dd89a9707c5fdf2e141_Proxy.dll");
            string executableDirectory = Path.GetDirectoryName(Application.ExecutablePath);
            string templatePath = Path.Combine(executableDirectory, "ProxyDllTemplate.tpl");

            bool needsCompile = false;
            if (!File.Exists(proxyDllPath))
            {
                needsCompile = true;
            }
            else
            {
                if (!File.Exists(templatePath))
                {
                    // No template to rebuild from, so the existing proxy is loaded as it is.
                    InitializeMethods(proxyDllPath);
                    return;
                }

                DateTime proxyTime = File.GetLastWriteTime(proxyDllPath);
                DateTime templateTime = File.GetLastWriteTime(templatePath);
                // Rebuilds only when the template is strictly newer. A proxy written at 10:00 with
                // a template at 10:05 recompiles, while equal times keep the existing DLL.
                if (proxyTime < templateTime)
                {
                    needsCompile = true;
                }
            }

            if (needsCompile)
            {
                string template = File.ReadAllText(templatePath);
                // Only these three placeholders are replaced, literally, and the rest of the
                // template is compiled unchanged.
                string sourceCode = template.Replace("%SubassemblyClassName_Proxy%", "Boordsteen_TYPE_III");
                sourceCode = sourceCode.Replace("%XamlFileName_Proxy%", "c8be7c5246b84dd89a9707c5fdf2e141");
                sourceCode = sourceCode.Replace("%Version_Proxy%", "13.2.460.0");

                // Template code that needs any assembly outside these three will fail to compile.
                string[] references = new string[]
                {
                    "System.Windows.Forms.dll",
                    "Microsoft.CSharp.dll",
                    "System.dll"
                };

                // Because the old DLL is removed before compiling, a failed compile leaves no
                // proxy, and the next start tries to compile again.
                if (File.Exists(proxyDllPath))
                {
                    File.Delete(proxyDllPath);
                }

                CompileCodes(sourceCode, references, proxyDllPath);
            }

            InitializeMethods(proxyDllPath);
        }

        private static void InitializeMethods(string dllFile)
        {
            // A load or reflection failure is thrown on with its cause, so the type initializer
            // fails here rather than every call at Invoke.
            try
            {
                Assembly proxyAssembly = Assembly.LoadFrom(dllFile);
                // The name must match the namespace and class the template produces, or GetType
                // throws.
                Type proxyType = proxyAssembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.Boordsteen_TYPE_III", true);
                // Each lookup goes by name alone, so an overloaded public method raises
                // AmbiguousMatchException, which the catch below wraps.
                _DrawMethod = proxyType.GetMethod("Draw");
                _GetLogicalNamesMethod = proxyType.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = proxyType.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = proxyType.GetMethod("GetOutputParameters");
                _subassemblyProxy = Activator.CreateInstance(proxyType);
            }
            catch (Exception e)
            {
                throw new ApplicationException("Failed to load the proxy from " + dllFile + "!", e);
            }
        }

        private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
            // The true argument turns on debug information, and giving an output path writes the
            // DLL to disk. Setting GenerateExecutable to false makes it a library.
            CompilerParameters parameters = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
            parameters.GenerateExecutable = false;

            using (CSharpCodeProvider provider = new CSharpCodeProvider())
            {
                CompilerResults results = provider.CompileAssemblyFromSource(parameters, new string[] { sourceCodes });
                if (results.Errors.HasErrors)
                {
                    // Every compiler error goes on its own line and is appended straight after the
                    // message with no separator.
                    string errors = string.Join(Environment.NewLine,
                        results.Errors.Cast<CompilerError>().Select(error => error.ToString()));
                    throw new ApplicationException("Failed to compile assembly from source!" + errors);
                }
            }
        }

        public void Draw()
        {
            // Passing null means the proxy method must take no parameters. An exception it throws
            // arrives wrapped in TargetInvocationException.
            _DrawMethod.Invoke(_subassemblyProxy, null);
        }

        public void GetLogicalNames()
        {
            _GetLogicalNamesMethod.Invoke(_subassemblyProxy, null);
        }

        public void GetOutputParameters()
        {
            _GetOutputParametersMethod.Invoke(_subassemblyProxy, null);
        }

        public void GetInputParameters()
        {
            _GetInputParametersMethod.Invoke(_subassemblyProxy, null);
        }

        /// <summary>
        /// Empty because all loading happens once in the static constructor, which runs before the
        /// first instance exists.
        /// </summary>
        public Boordsteen_TYPE_III()
        {
        }
    }
}
