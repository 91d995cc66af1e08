namespace Subassembly
{
    using System;
    using System.IO;
    using System.Linq;
    using System.Reflection;
    using System.CodeDom.Compiler;
    using System.Windows.Forms;
    using Microsoft.CSharp;

    internal class Boordsteen_TYPE_I
    {
        static Boordsteen_TYPE_I()
        {            
            _subassemblyProxy = null;
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;
            // The proxy DLL lives beside this assembly, while the template is looked up beside the
            // host executable; the two directories can differ.
            string xamlFileDir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string dllPath = Path.Combine(xamlFileDir, "b182559e61e1441791347e467e75f0fa_Proxy.dll");
            string exeDir = Path.GetDirectoryName(Application.ExecutablePath);
            string templatePath = Path.Combine(exeDir, "ProxyDllTemplate.tpl");
            bool shouldReCompile = false;
            if (!File.Exists(dllPath))
            {
                // If proxy dll is not generated, we should create new one.
                shouldReCompile = true;
            }
            else
            {
                if (File.Exists(templatePath))
                {
                    DateTime proxyWriteTime = File.GetLastWriteTime(dllPath);
                    DateTime templateWriteTime = File.GetLastWriteTime(templatePath);
                    // A template newer than the DLL forces a rebuild; equal timestamps keep the
                    // existing DLL.
                    if (proxyWriteTime < templateWriteTime)
                    {
                        // We have upgraded template, we should create new dll.
                        shouldReCompile = true;
                    }
                }
                else
                {
                    // With a DLL present but no template, the existing DLL is loaded as it is.
                    InitializeMethods(dllPath);
                    return;
                }
            }
            if (shouldReCompile)
            {
                // Reached only when a rebuild is needed; if the DLL is missing and the template is
                // missing too, this throws and the type initializer fails, so every later use of
                // the class throws TypeInitializationException.
                string codes = File.ReadAllText(templatePath);
                codes = codes.Replace("%SubassemblyClassName_Proxy%", "Boordsteen_TYPE_I");
                codes = codes.Replace("%XamlFileName_Proxy%", "b182559e61e1441791347e467e75f0fa");
                codes = codes.Replace("%Version_Proxy%", "13.2.549.0");

                // Add the assemblies those we should reference to.
                string[] assemblies = { "System.Windows.Forms.dll", "Microsoft.CSharp.dll", "System.dll" };
                
                // Deleted before compiling so a failed compile leaves no stale DLL; the next load
                // then retries the build.
                if(File.Exists(dllPath))
                {
                    File.Delete(dllPath);
                }
                CompileCodes(codes, assemblies, dllPath);
            }
            InitializeMethods(dllPath);
        }

        /// <summary>
        /// Initialize methods through Reflection.
        /// </summary>
        /// <param name="dllFile">DLL file of the Proxy to the Subassembly.</param>
        private static void InitializeMethods(string dllFile)
        {
            // A load, lookup or construction failure is thrown on with its cause, so the type
            // initializer fails here rather than the forwarding methods.
            try
            {
                Assembly asm = Assembly.LoadFrom(dllFile);
                // The type name must match what the template declares after placeholder
                // replacement; the true flag makes a mismatch throw.
                Type type = asm.GetType("Autodesk.SubassemblyComposer.CivilRuntime.Boordsteen_TYPE_I", true);
                _DrawMethod = type.GetMethod("Draw");
                _GetLogicalNamesMethod = type.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = type.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = type.GetMethod("GetOutputParameters");
                _subassemblyProxy = Activator.CreateInstance(type);
            }
            catch (Exception e)
            {
                throw new ApplicationException("Failed to load the proxy from " + dllFile + "!", e);
            }
        }
        /// <summary>
        /// Compiling the codes to DLL files.
        /// </summary>
        /// <param name="sourceCodes">source codes of the C# code</param>
        /// <param name="assembliesReferenced">assemblies those a Reference to.</param>
        /// <param name="outputDLLPath">output dll file path</param>
        private static void CompileCodes(string sourceCodes, string[] assembliesReferenced,
            string outputDLLPath)
        {
            // The true flag asks for debug information; the compiled DLL is written to the output
            // path and reused on later runs.
            CompilerParameters cParams = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
            cParams.GenerateExecutable = false;
            using (CSharpCodeProvider provider = new CSharpCodeProvider())
            {
                CompilerResults compileResults = provider.CompileAssemblyFromSource(cParams, sourceCodes);
                if (compileResults.Errors.HasErrors)
                {
                    string errors = string.Join(Environment.NewLine,
                        compileResults.Errors.Cast<CompilerError>().Select(error => error.ToString()));
                    throw new ApplicationException("Failed to compile assembly from source!" + errors);
                }
            }
        }

        /// <summary>
        /// Executing Draw method.
        /// </summary>
        public void Draw()
        {
            // All forwarding methods share one static proxy instance, so every wrapper instance
            // acts on the same state.
            _DrawMethod.Invoke(_subassemblyProxy, null);
        }

        /// <summary>
        /// Executing GetLogicalNames method.
        /// </summary>
        public void GetLogicalNames()
        {
            _GetLogicalNamesMethod.Invoke(_subassemblyProxy, null);
        }

        /// <summary>
        /// Executing GetOutputParameters method.
        /// </summary>
        public void GetOutputParameters()
        {
            _GetOutputParametersMethod.Invoke(_subassemblyProxy, null);
        }

        /// <summary>
        /// Executing GetInputParameters method.
        /// </summary>
        public void GetInputParameters()
        {
            _GetInputParametersMethod.Invoke(_subassemblyProxy, null);
        }

        private static object _subassemblyProxy;
        private static MethodInfo _DrawMethod;
        private static MethodInfo _GetLogicalNamesMethod;
        private static MethodInfo _GetInputParametersMethod;
        private static MethodInfo _GetOutputParametersMethod;
    }
}
