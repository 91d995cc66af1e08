// Stand-in for the host's subassembly runtime template: the subassembly classes fill in its class
// name, xaml id and version, compile it into their proxy DLL and forward the host's calls to it.
// Each call only shows what reached it.
using System;

namespace Autodesk.SubassemblyComposer.CivilRuntime
{
    public class %SubassemblyClassName_Proxy%
    {
        static void Show(string method)
        {
            Console.WriteLine("%SubassemblyClassName_Proxy% %XamlFileName_Proxy% %Version_Proxy% " + method);
        }

        public void GetLogicalNames() { Show("GetLogicalNames"); }
        public void GetInputParameters() { Show("GetInputParameters"); }
        public void GetOutputParameters() { Show("GetOutputParameters"); }
        public void Draw() { Show("Draw"); }
    }
}
