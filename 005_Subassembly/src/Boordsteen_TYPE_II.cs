using System;
using System.Reflection;
using System.IO;
using System.Linq;
using System.CodeDom.Compiler;
using Microsoft.CSharp;

// Note:
//		Class Boordsteen_TYPE_II is the proxy that is generated and called by other outside applications, e.g. Civil 3D and Subassembly Composer.
//		This proxy class is a convenient wrapper that facilitates the creation of the _subassemblySrc field at run time, and
//		the propagation of other outside calls to method(s) in the _subassemblySrc class. 

namespace Subassembly
{
	internal class Boordsteen_TYPE_II
	{
		private static object _subassemblyProxy = null;
		private static MethodInfo _DrawMethod = null;
		private static MethodInfo _GetLogicalNamesMethod = null;
		private static MethodInfo _GetInputParametersMethod = null;
		private static MethodInfo _GetOutputParametersMethod = null;

		/// <summary>
		/// Runs once per AppDomain before first use. An exception thrown here surfaces as
		/// TypeInitializationException, and the type stays unusable for the rest of that AppDomain.
		/// </summary>
		static Boordsteen_TYPE_II()
		{
			// Compile the source code for the class 'Boordsteen_TYPE_II' in the subassembly. The compilation happens when the first time the subassembly method is called. 

			string executingDir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
			// The compiled library sits beside this assembly, while the template is read from the
			// host application's directory.
			string dllFilePath = Path.Combine(executingDir, "8f3515e9230e4c08bf113351d5b0a847_Proxy.dll");
			string applicationDir = Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath);
			string templateFilePath = Path.Combine(applicationDir, "ProxyDllTemplate.tpl");

			// Always check the timestamp of the template file. If the file is updated, it implies the subassembly code is updated.
			// And then the proxy dll file needs to be re-compiled.
			bool forceCompile = false;

			if (File.Exists(dllFilePath))
			{
				if (File.Exists(templateFilePath))
				{
					DateTime dllTimestamp = File.GetLastWriteTime(dllFilePath);
					DateTime templateTimestamp = File.GetLastWriteTime(templateFilePath);

					// Recompiles only when the template is strictly newer. Equal timestamps keep
					// the existing library.
					if (dllTimestamp < templateTimestamp)
						forceCompile = true;
				}
				else
				{
					// No template to rebuild from, so the existing library is loaded as it is.
					InitializeMethods(dllFilePath);
					return;
				}
			}
			else
			{
				forceCompile = true;
			}


			if (forceCompile)
			{
				string templateContent = File.ReadAllText(templateFilePath);
				// Placeholders are replaced literally, so a token absent from the template leaves
				// the text unchanged.
				string sourceCodes = templateContent.Replace("%SubassemblyClassName_Proxy%", "Boordsteen_TYPE_II");
				sourceCodes = sourceCodes.Replace("%XamlFileName_Proxy%", "8f3515e9230e4c08bf113351d5b0a847");
				sourceCodes = sourceCodes.Replace("%Version_Proxy%", "13.2.460.0");

				string[] assembliesReferenced = {
				"System.Windows.Forms.dll",
				"Microsoft.CSharp.dll",
				"System.dll"
			};
				// The old library is removed before compiling. If compilation then fails, no
				// library remains and the next start compiles again.
				if (File.Exists(dllFilePath))
					File.Delete(dllFilePath);

				CompileCodes(sourceCodes, assembliesReferenced, dllFilePath);
			}

			InitializeMethods(dllFilePath);
		}

		// This method initializes those method fields such that these methods can be later invoked at run-time when this class' methods are called.
		private static void InitializeMethods(string dllFile)
		{
			try
			{
				Assembly assem = Assembly.LoadFrom(dllFile);
				// Passing true makes a missing type throw instead of returning null.
				Type type = assem.GetType("Autodesk.SubassemblyComposer.CivilRuntime.Boordsteen_TYPE_II", true);
				_DrawMethod = type.GetMethod(nameof(Draw));
				_GetLogicalNamesMethod = type.GetMethod(nameof(GetLogicalNames));
				_GetInputParametersMethod = type.GetMethod(nameof(GetInputParameters));
				_GetOutputParametersMethod = type.GetMethod(nameof(GetOutputParameters));
				// A single shared instance serves every call made through any proxy object.
				_subassemblyProxy = Activator.CreateInstance(type);
			}
			catch (System.Exception e)
			{
				throw new ApplicationException("Failed to load the proxy from " + dllFile + "!", e);
			}
		}

		// This method compiles the source codes of the subassembly class.
		private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
		{
			// The third argument requests debug information. The output is written to the given
			// path, which is the file loaded afterwards.
			var options = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
			options.GenerateExecutable = false;

			using (var codeProvider = new CSharpCodeProvider())
			{
				CompilerResults results = codeProvider.CompileAssemblyFromSource(options, sourceCodes);				
				if (results.Errors.HasErrors)
				{
					string errors = string.Join(Environment.NewLine,
						results.Errors.Cast<CompilerError>().Select(error => error.ToString()));
					throw new ApplicationException("Failed to compile assembly from source!" + errors);
				}
				
			}
		}

		// This method is automatically invoked when the subassembly is being drawn after it's inserted into a corridor, etc., 
		// or when the subassembly properties are being modified subsequently.
		public void Draw()
		{	
			 // Arguments are null because the target methods are looked up by name alone and are
			 // invoked without parameters.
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
	}
} 
