// Stand-in for the host program: it plays the host's part on the API stand-in (stubs/HostApi). It
// opens one empty drawing, loads plug-in DLLs (NETLOAD) and runs their commands, places
// subassemblies, and reads everything from a script: the file named on the command line, or else
// standard input, one line at a time. A line is a command with its arguments, or the answer to
// the prompt that is open.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Civil.ApplicationServices;
using Autodesk.Civil.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;
using Microsoft.Win32;

static class Runner
{
    static TextReader script;
    static readonly Dictionary<string, MethodInfo> commands = new Dictionary<string, MethodInfo>(StringComparer.OrdinalIgnoreCase);
    static Document Doc => Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;

    [STAThread]
    static int Main(string[] args)
    {
        script = args.Length > 0 ? File.OpenText(args[0]) : Console.In;
        // As the host's installation does: the content folder, ending in a separator.
        string content = Path.Combine(Path.GetDirectoryName(typeof(Runner).Assembly.Location), "Content") + Path.DirectorySeparatorChar;
        Registry.LocalMachine.CreateSubKey(HostApplicationServices.Current.UserRegistryProductRootKey).SetValue("AECCContent_Dir", content);
        Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.Add("");
        Doc.Editor.Input = message => script.ReadLine();

        string line;
        while ((line = script.ReadLine()) != null)
        {
            var words = line.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
            if (words.Length == 0 || words[0].StartsWith(";")) continue;
            Console.WriteLine(Environment.NewLine + "Command: " + line);
            if (words[0].Equals("QUIT", StringComparison.OrdinalIgnoreCase)) break;
            try { Run(words[0].ToUpperInvariant(), words.Skip(1).ToArray()); }
            catch (System.Exception ex) { Console.WriteLine((ex is TargetInvocationException ? ex.InnerException : ex).ToString()); }
            // While a form of the plug-in is shown, its messages are pumped.
            while (System.Windows.Forms.Application.OpenForms.Cast<Form>().Any(f => f.Visible))
            {
                System.Windows.Forms.Application.DoEvents();
                Thread.Sleep(20);
            }
        }
        return 0;
    }

    static Point3d P(string s)
    {
        var v = s.Split(',').Select(x => double.Parse(x, CultureInfo.InvariantCulture)).ToArray();
        return new Point3d(v[0], v[1], v.Length > 2 ? v[2] : 0);
    }

    static ObjectId Add(Entity e)
    {
        using (var tr = Doc.TransactionManager.StartTransaction())
        {
            var id = Doc.Database.ModelSpace.AppendEntity(e);
            tr.AddNewlyCreatedDBObject(e, true);
            tr.Commit();
            Console.WriteLine(e.GetType().Name + " " + id.Handle);
            return id;
        }
    }

    static void Run(string name, string[] a)
    {
        var db = Doc.Database;
        switch (name)
        {
            case "NETLOAD":
                // Every public method of every type is scanned here. When an assembly marks
                // classes with CommandClass, AutoCAD searches only those classes.
                foreach (var m in Assembly.LoadFrom(a[0]).GetTypes().SelectMany(t => t.GetMethods()))
                {
                    object[] attributes;
                    // A method whose signature names an assembly that is not here is no command.
                    try { attributes = m.GetCustomAttributes(typeof(CommandMethodAttribute), false); }
                    catch (FileNotFoundException) { continue; }
                    foreach (CommandMethodAttribute c in attributes) commands[c.GlobalName] = m;
                }
                break;
            case "LAYER":
                using (var tr = Doc.TransactionManager.StartTransaction())
                {
                    var table = (LayerTable)tr.GetObject(db.LayerTableId, OpenMode.ForWrite);
                    var layer = new LayerTableRecord { Name = a[0] };
                    if (a.Length > 1) layer.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, short.Parse(a[1]));
                    table.Add(layer);
                    tr.Commit();
                }
                break;
            case "3DPOLY":
                Add(new Polyline3d(Poly3dType.SimplePoly, new Point3dCollection(a.Select(P).ToArray()), false));
                break;
            case "XRECORD":
                {
                    var owner = db.FindByHandle(a[0]);
                    owner.CreateExtensionDictionary();
                    using (var tr = Doc.TransactionManager.StartTransaction())
                    {
                        var dict = (DBDictionary)tr.GetObject(owner.ExtensionDictionary, OpenMode.ForWrite);
                        dict.SetAt(a[1], new Xrecord { Data = new ResultBuffer(a.Skip(2).Select(t => new TypedValue(DxfCode.Text, t)).ToArray()) });
                        tr.Commit();
                    }
                }
                break;
            case "ALIGNMENT":
                {
                    var alignment = new Alignment { Name = a[0] };
                    for (int i = 2; i < a.Length; i++) alignment.Entities.AddFixedLine(P(a[i - 1]), P(a[i]));
                    Add(alignment);
                }
                break;
            case "PROFILEVIEW":
                {
                    var alignment = db.FindByName<Alignment>(a[0]);
                    var style = new ProfileViewStyle();
                    style.GraphStyle.VerticalExaggeration = double.Parse(a[5], CultureInfo.InvariantCulture);
                    db.Add(style, null);
                    alignment.AddProfileView(Add(new ProfileView
                    {
                        Name = a[1], Location = P(a[2]), StyleId = style.Id,
                        StationStart = double.Parse(a[3], CultureInfo.InvariantCulture),
                        ElevationMin = double.Parse(a[4], CultureInfo.InvariantCulture),
                    }));
                }
                break;
            case "TINSURFACE":
            case "VOLUMESURFACE":
                {
                    var surface = name == "TINSURFACE" ? new TinSurface() : new TinVolumeSurface();
                    surface.Name = a[0];
                    foreach (var t in a.Skip(1).Select(t => t.Split(';').Select(P).ToArray())) surface.AddTriangle(t[0], t[1], t[2]);
                    Add(surface);
                }
                break;
            case "BREAKLINE":
                db.FindByName<TinSurface>(a[0]).BreaklinesDefinition.Add(new SurfaceOperationAddBreakline { new SurfaceBreakline(new Point3dCollection(a.Skip(1).Select(P).ToArray())) });
                break;
            case "PIPENETWORK":
                {
                    var network = new Network { Name = a[0] };
                    db.Add(network, null);
                    foreach (var p in a.Skip(1).Select(t => t.Split(';').Select(P).ToArray()))
                        network.AddPipe(Add(new Pipe { Name = a[0] + "-" + network.GetPipeIds().Count, StartPoint = p[0], EndPoint = p[1] }));
                }
                break;
            case "SUBASSEMBLY":
                {
                    var type = Assembly.LoadFrom(a[0]).GetTypes().First(t => t.Name == a[1]);
                    var sa = Activator.CreateInstance(type, true);
                    foreach (var m in new[] { "GetLogicalNames", "GetInputParameters", "GetOutputParameters", "Draw" })
                        type.GetMethod(m).Invoke(sa, null);
                }
                break;
            case "LIST":
                List(db);
                break;
            default:
                if (!commands.TryGetValue(name, out var method)) { Console.WriteLine("Unknown command \"" + name + "\"."); break; }
                // A new instance is created for each run of an instance command, so no field
                // survives between runs. AutoCAD keeps one instance of the declaring class per
                // document and reuses it.
                method.Invoke(method.IsStatic ? null : Activator.CreateInstance(method.DeclaringType), null);
                break;
        }
    }

    static void List(Database db)
    {
        foreach (var layer in db.Layers) Console.WriteLine(layer.Describe());
        foreach (var block in db.Blocks)
        {
            Console.WriteLine(block.Describe());
            foreach (var e in block.Children) Console.WriteLine("  " + e.Handle.ToString("X") + " " + e.Describe());
        }
        foreach (var o in db.Objects.Where(o => o is PointGroup || o is Network)) Console.WriteLine(o.Describe());
        Console.WriteLine("PDMODE=" + db.Pdmode + " PDSIZE=" + db.Pdsize);
    }
}
