// Stand-in for the host CAD program's .NET API: the host cannot run here, so this file holds only
// the types and members that the plug-ins call, over an in-memory drawing that keeps what they
// write and gives back what they read. It is not the host's code.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.Runtime
{
    [AttributeUsage(AttributeTargets.Method)]
    public class CommandMethodAttribute : Attribute
    {
        public CommandMethodAttribute(string globalName) { GlobalName = globalName; }
        public string GlobalName { get; }
    }

    public class Exception : System.Exception
    {
        public Exception(string message) : base(message) { }
    }

    public class ProgressMeter
    {
        int limit, pos;
        string text;
        /// <summary>
        /// Progress is printed to the console as lines, whereas AutoCAD's ProgressMeter shows it on
        /// the status bar.
        /// </summary>
        public void Start(string displayString) { text = displayString; pos = 0; Console.WriteLine(text); }
        public void SetLimit(int max) { limit = max; }
        public void MeterProgress() { pos++; Console.WriteLine(text + ": " + pos + "/" + limit); }
        public void Stop() { Console.WriteLine(text + ": done"); }
    }
}

namespace Autodesk.AutoCAD.Geometry
{
    public struct Point2d
    {
        public Point2d(double x, double y) { X = x; Y = y; }
        public double X { get; }
        public double Y { get; }
        public override string ToString() => "(" + Fmt.D(X) + "," + Fmt.D(Y) + ")";
    }

    public struct Point3d
    {
        public Point3d(double x, double y, double z) { X = x; Y = y; Z = z; }
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
        public static bool operator ==(Point3d a, Point3d b) => a.X == b.X && a.Y == b.Y && a.Z == b.Z;
        public static bool operator !=(Point3d a, Point3d b) => !(a == b);
        public override bool Equals(object o) => o is Point3d p && p == this;
        public override int GetHashCode() => X.GetHashCode() ^ Y.GetHashCode() ^ Z.GetHashCode();
        public override string ToString() => "(" + Fmt.D(X) + "," + Fmt.D(Y) + "," + Fmt.D(Z) + ")";
    }

    public class Point2dCollection : List<Point2d> { }

    public class Point3dCollection : List<Point3d>
    {
        public Point3dCollection() { }
        public Point3dCollection(Point3d[] points) : base(points) { }
    }

    static class Fmt
    {
        public static string D(double v) => v.ToString("0.###", CultureInfo.InvariantCulture);
    }
}

namespace Autodesk.AutoCAD.Colors
{
    public enum ColorMethod { ByAci = 195, ByColor = 194 }

    public sealed class Color
    {
        public ColorMethod ColorMethod { get; private set; }
        public byte Red { get; private set; }
        public byte Green { get; private set; }
        public byte Blue { get; private set; }
        public short ColorIndex { get; private set; }
        public static Color FromRgb(byte red, byte green, byte blue) =>
            new Color { ColorMethod = ColorMethod.ByColor, Red = red, Green = green, Blue = blue };
        public static Color FromColorIndex(ColorMethod method, short index) =>
            new Color { ColorMethod = method, ColorIndex = index };
        public override string ToString() =>
            ColorMethod == ColorMethod.ByAci ? "ACI " + ColorIndex : "RGB " + Red + "," + Green + "," + Blue;
    }
}

namespace Autodesk.AutoCAD.DatabaseServices
{
    using Autodesk.AutoCAD.Colors;

    public enum OpenMode { ForRead, ForWrite, ForNotify }
    public enum DxfCode { Start = 0, Text = 1 }
    public enum Poly3dType { SimplePoly }

    public struct ObjectId
    {
        internal readonly DBObject Obj;
        internal ObjectId(DBObject obj) { Obj = obj; }
        public static readonly ObjectId Null = default(ObjectId);
        public bool IsNull => Obj == null;
        /// <summary>
        /// The handle is given as a hex string here, whereas in AutoCAD ObjectId.Handle is a Handle
        /// value.
        /// </summary>
        public string Handle => Obj == null ? "0" : Obj.Handle.ToString("X");
        public static bool operator ==(ObjectId a, ObjectId b) => ReferenceEquals(a.Obj, b.Obj);
        public static bool operator !=(ObjectId a, ObjectId b) => !(a == b);
        public override bool Equals(object o) => o is ObjectId id && id == this;
        public override int GetHashCode() => Obj == null ? 0 : Obj.GetHashCode();
        public DBObject GetObject(OpenMode mode)
        {
            if (Obj == null || Obj.Database == null) throw new Runtime.Exception("eNullObjectId");
            if (Obj.Database.TransactionManager.TopTransaction == null) throw new Runtime.Exception("eNoActiveTransactions");
            return Obj.Database.TransactionManager.TopTransaction.GetObject(this, mode);
        }
    }

    public class ObjectIdCollection : List<ObjectId>
    {
        public ObjectIdCollection() { }
        public ObjectIdCollection(ObjectId[] ids) : base(ids) { }
    }

    public class DBObjectCollection : List<DBObject> { }

    public abstract class DBObject : IDisposable
    {
        public Database Database { get; internal set; }
        public long Handle { get; internal set; }
        public DBObject Owner { get; internal set; }
        public ObjectId Id => Database == null ? ObjectId.Null : new ObjectId(this);
        public ObjectId ExtensionDictionary { get; internal set; }
        /// <summary>
        /// This does nothing here, whereas AutoCAD switches an object opened for read to write.
        /// </summary>
        public void UpgradeOpen() { }
        public void CreateExtensionDictionary()
        {
            if (ExtensionDictionary.IsNull) ExtensionDictionary = Database.Add(new DBDictionary(), this);
        }
        public void Dispose() { }
        public virtual IEnumerable<DBObject> Children => Enumerable.Empty<DBObject>();
        public virtual string Describe() => GetType().Name;
    }

    public abstract class Entity : DBObject
    {
        public string Layer { get; set; } = "0";
        public Color Color { get; set; } = Color.FromColorIndex(ColorMethod.ByAci, 256);
        public virtual string DxfName => GetType().Name.ToUpperInvariant();
        /// <summary>
        /// This leaves layer "0" and color 256 as set above, whereas in AutoCAD it applies the
        /// database's current layer, color and other settings.
        /// </summary>
        public void SetDatabaseDefaults() { }
        public override string Describe() => GetType().Name + " layer=" + Layer + " color=" + Color + " " + Details();
        protected virtual string Details() => "";
    }

    public abstract class Curve : Entity { }

    public class Polyline : Curve
    {
        readonly List<Point2d> vertices = new List<Point2d>();
        public override string DxfName => "LWPOLYLINE";
        public int NumberOfVertices => vertices.Count;
        public Point2d GetPoint2dAt(int index) => vertices[index];
        /// <summary>
        /// Bulge and widths are dropped, so arcs and widths that AutoCAD would keep are lost.
        /// </summary>
        public void AddVertexAt(int index, Point2d pt, double bulge, double startWidth, double endWidth) => vertices.Insert(index, pt);

        // A positive distance moves each segment to the right of the drawing direction.
        public DBObjectCollection GetOffsetCurves(double offsetDist)
        {
            var copy = new Polyline { Layer = Layer, Color = Color };
            for (int i = 0; i < vertices.Count; i++)
            {
                // Each vertex is moved along the normal of one segment, with the last vertex using
                // the segment before it, so corners are not joined where the offset lines meet as
                // in AutoCAD's offset.
                int a = Math.Min(i, vertices.Count - 2), b = a + 1;
                double dx = vertices[b].X - vertices[a].X, dy = vertices[b].Y - vertices[a].Y, len = Math.Sqrt(dx * dx + dy * dy);
                double nx = len == 0 ? 0 : dy / len, ny = len == 0 ? 0 : -dx / len;
                copy.vertices.Add(new Point2d(vertices[i].X + nx * offsetDist, vertices[i].Y + ny * offsetDist));
            }
            return new DBObjectCollection { copy };
        }
        protected override string Details() => string.Join(" ", vertices);
    }

    public class PolylineVertex3d : Entity
    {
        public Point3d Position { get; internal set; }
    }

    public class Polyline3d : Curve, IEnumerable
    {
        readonly List<PolylineVertex3d> vertices = new List<PolylineVertex3d>();
        public override string DxfName => "POLYLINE";
        public Polyline3d(Poly3dType type, Point3dCollection vertices, bool closed)
        {
            // The type and closed arguments are ignored, so asking for a closed polyline has no
            // effect here.
            foreach (var p in vertices) this.vertices.Add(new PolylineVertex3d { Position = p, Owner = this });
        }
        public IEnumerator GetEnumerator()
        {
            foreach (var v in vertices) yield return v.Id;
        }
        public override IEnumerable<DBObject> Children => vertices;
        protected override string Details() => string.Join(" ", vertices.Select(v => v.Position));
    }

    public class DBText : Entity
    {
        public override string DxfName => "TEXT";
        public Point3d Position { get; set; }
        public double Height { get; set; }
        public string TextString { get; set; } = "";
        protected override string Details() => "at " + Position + " h=" + Height + " \"" + TextString + "\"";
    }

    public class DBPoint : Entity
    {
        public DBPoint(Point3d position) { Position = position; }
        public override string DxfName => "POINT";
        public Point3d Position { get; set; }
        protected override string Details() => "at " + Position;
    }

    public class BlockReference : Entity
    {
        public BlockReference(Point3d position, ObjectId blockTableRecord) { Position = position; BlockTableRecord = blockTableRecord; }
        public override string DxfName => "INSERT";
        public Point3d Position { get; set; }
        public ObjectId BlockTableRecord { get; }
        protected override string Details() => "block=" + ((BlockTableRecord)BlockTableRecord.Obj).Name + " at " + Position;
    }

    public abstract class SymbolTableRecord : DBObject
    {
        public string Name { get; set; }
    }

    public abstract class SymbolTable<T> : DBObject, IEnumerable where T : SymbolTableRecord
    {
        internal readonly List<T> Records = new List<T>();
        public bool Has(string name) => Records.Any(r => string.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase));
        public ObjectId this[string name] => Records.First(r => string.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase)).Id;
        public ObjectId Add(T record)
        {
            if (string.IsNullOrEmpty(record.Name) || Has(record.Name)) throw new Runtime.Exception("eDuplicateRecordName");
            Records.Add(record);
            return Database.Add(record, this);
        }
        public IEnumerator GetEnumerator() => Records.Select(r => (object)r.Id).GetEnumerator();
        public override IEnumerable<DBObject> Children => Records;
    }

    public class LayerTableRecord : SymbolTableRecord
    {
        public Color Color { get; set; } = Color.FromColorIndex(ColorMethod.ByAci, 7);
        public override string Describe() => "Layer " + Name + " color=" + Color;
    }

    public class LayerTable : SymbolTable<LayerTableRecord> { }

    public class BlockTableRecord : SymbolTableRecord, IEnumerable
    {
        public const string ModelSpace = "*Model_Space";
        readonly List<Entity> entities = new List<Entity>();
        public Point3d Origin { get; set; }
        public ObjectId AppendEntity(Entity entity)
        {
            entities.Add(entity);
            entity.Owner = this;
            return Database == null ? ObjectId.Null : Database.Add(entity, this);
        }
        internal void Remove(Entity e) => entities.Remove(e);
        public IEnumerator GetEnumerator() => entities.Select(e => (object)e.Id).GetEnumerator();
        public override IEnumerable<DBObject> Children => entities;
        public override string Describe() => "Block " + Name + " origin=" + Origin;
    }

    public class BlockTable : SymbolTable<BlockTableRecord> { }

    public class DBDictionary : DBObject
    {
        readonly Dictionary<string, DBObject> entries = new Dictionary<string, DBObject>();
        public ObjectId GetAt(string entryName)
        {
            if (!entries.TryGetValue(entryName, out var o)) throw new Runtime.Exception("eKeyNotFound");
            return o.Id;
        }
        public ObjectId SetAt(string searchKey, DBObject newValue)
        {
            entries[searchKey] = newValue;
            return Database.Add(newValue, this);
        }
    }

    public struct TypedValue
    {
        public TypedValue(DxfCode typeCode, object value) { TypeCode = (short)typeCode; Value = value; }
        public short TypeCode { get; }
        public object Value { get; }
        public override string ToString() => "(" + TypeCode + "," + Value + ")";
    }

    public class ResultBuffer : IEnumerable<TypedValue>
    {
        readonly List<TypedValue> values;
        public ResultBuffer(params TypedValue[] values) { this.values = values.ToList(); }
        public IEnumerator<TypedValue> GetEnumerator() => values.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
        // The text form is "(" + each "(code,value)" + ")".
        public override string ToString() => "(" + string.Concat(values) + ")";
    }

    public class Xrecord : DBObject
    {
        public ResultBuffer Data { get; set; }
    }

    public class HostApplicationServices
    {
        public static HostApplicationServices Current { get; } = new HostApplicationServices();
        /// <summary>
        /// This is a fixed key, not the installed product's registry root as in AutoCAD.
        /// </summary>
        public string UserRegistryProductRootKey => @"Software\HostStandIn\R1.0\Civil";
    }

    public class Transaction : IDisposable
    {
        readonly TransactionManager manager;
        readonly List<DBObject> added = new List<DBObject>();
        bool done;
        internal Transaction(TransactionManager manager) { this.manager = manager; }
        public DBObject GetObject(ObjectId id, OpenMode mode) => GetObject(id, mode, false);
        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased)
        {
            // The mode and openErased arguments are ignored and the same object is returned,
            // whereas AutoCAD opens it in that mode and refuses erased objects unless asked.
            if (id.IsNull || id.Obj.Database == null) throw new Runtime.Exception("eNullObjectId");
            return id.Obj;
        }
        public void AddNewlyCreatedDBObject(DBObject obj, bool add) { if (add) added.Add(obj); }
        public void Commit() { done = true; manager.End(this); }
        public void Dispose()
        {
            if (done) return;
            done = true;
            // An aborted transaction takes back the objects it added.
            foreach (var o in added) o.Database?.Remove(o);
            manager.End(this);
        }
    }

    public class TransactionManager
    {
        readonly Stack<Transaction> open = new Stack<Transaction>();
        public Transaction TopTransaction => open.Count == 0 ? null : open.Peek();
        public Transaction StartTransaction() { var t = new Transaction(this); open.Push(t); return t; }
        public DBObject GetObject(ObjectId id, OpenMode mode)
        {
            if (TopTransaction == null) throw new Runtime.Exception("eNoActiveTransactions");
            return TopTransaction.GetObject(id, mode);
        }
        internal void End(Transaction t) { if (open.Count > 0 && open.Peek() == t) open.Pop(); }
    }

    public class Database
    {
        long nextHandle = 0x10;
        readonly List<DBObject> objects = new List<DBObject>();
        public IReadOnlyList<DBObject> Objects => objects;
        readonly LayerTable layers;
        readonly BlockTable blocks;
        public Database()
        {
            TransactionManager = new ApplicationServices.TransactionManager();
            layers = (LayerTable)Add(new LayerTable(), null).Obj;
            blocks = (BlockTable)Add(new BlockTable(), null).Obj;
            layers.Add(new LayerTableRecord { Name = "0" });
            blocks.Add(new BlockTableRecord { Name = BlockTableRecord.ModelSpace });
        }
        public TransactionManager TransactionManager { get; }
        public ObjectId LayerTableId => layers.Id;
        public ObjectId BlockTableId => blocks.Id;
        public int Pdmode { get; set; }
        public double Pdsize { get; set; }

        public ObjectId Add(DBObject obj, DBObject owner)
        {
            if (obj.Database == null)
            {
                obj.Database = this;
                obj.Handle = nextHandle++;
                obj.Owner = owner ?? obj.Owner;
                objects.Add(obj);
                foreach (var child in obj.Children.ToList()) Add(child, obj);
            }
            return obj.Id;
        }

        internal void Remove(DBObject obj)
        {
            foreach (var child in obj.Children.ToList()) Remove(child);
            objects.Remove(obj);
            (obj.Owner as BlockTableRecord)?.Remove(obj as Entity);
            (obj.Owner as LayerTable)?.Records.Remove(obj as LayerTableRecord);
            (obj.Owner as BlockTable)?.Records.Remove(obj as BlockTableRecord);
            obj.Database = null;
        }

        public DBObject FindByHandle(string handle) =>
            long.TryParse(handle, NumberStyles.HexNumber, CultureInfo.InvariantCulture, out var h) ? Objects.FirstOrDefault(o => o.Handle == h) : null;

        // Civil objects and table records are known by their Name.
        public T FindByName<T>(string name) where T : DBObject =>
            objects.OfType<T>().FirstOrDefault(o => o.GetType().GetProperty("Name")?.GetValue(o) as string == name);

        public BlockTableRecord ModelSpace => (BlockTableRecord)blocks[BlockTableRecord.ModelSpace].Obj;
        public IEnumerable<LayerTableRecord> Layers => layers.Records;
        public IEnumerable<BlockTableRecord> Blocks => blocks.Records;
    }
}

namespace Autodesk.AutoCAD.EditorInput
{
    public enum PromptStatus { OK = 5100, None = 5000, Error = -5001, Cancel = -5002 }

    public class PromptOptions
    {
        public PromptOptions(string message) { Message = message; }
        public string Message { get; set; }
    }

    public class PromptPointOptions : PromptOptions
    {
        public PromptPointOptions(string message) : base(message) { }
    }

    public class PromptIntegerOptions : PromptOptions
    {
        public PromptIntegerOptions(string message) : base(message) { }
        public bool AllowNegative { get; set; } = true;
        public bool AllowNone { get; set; }
        public bool AllowZero { get; set; } = true;
        public bool UseDefaultValue { get; set; }
        public int DefaultValue { get; set; }
    }

    public class PromptEntityOptions : PromptOptions
    {
        internal readonly List<Type> Allowed = new List<Type>();
        internal string RejectMessage;
        public PromptEntityOptions(string message) : base(message) { }
        public void SetRejectMessage(string message) { RejectMessage = message; }
        /// <summary>
        /// The match argument is ignored and GetEntity accepts only the exact listed types, whereas
        /// AutoCAD also accepts derived classes when match is false.
        /// </summary>
        public void AddAllowedClass(Type type, bool match)
        {
            if (RejectMessage == null) throw new Runtime.Exception("eNotApplicable: SetRejectMessage first");
            Allowed.Add(type);
        }
    }

    public class PromptSelectionOptions
    {
        public string MessageForAdding { get; set; }
        public string MessageForRemoval { get; set; }
    }

    public class SelectionFilter
    {
        public SelectionFilter(TypedValue[] value) { Values = value; }
        internal TypedValue[] Values { get; }
    }

    public class SelectionSet
    {
        readonly ObjectId[] ids;
        internal SelectionSet(ObjectId[] ids) { this.ids = ids; }
        public ObjectId[] GetObjectIds() => ids;
    }

    public class PromptResult
    {
        public PromptStatus Status { get; internal set; }
    }

    public class PromptPointResult : PromptResult { public Point3d Value { get; internal set; } }
    public class PromptIntegerResult : PromptResult { public int Value { get; internal set; } }
    public class PromptEntityResult : PromptResult { public ObjectId ObjectId { get; internal set; } }
    public class PromptSelectionResult : PromptResult { public SelectionSet Value { get; internal set; } }

    public class Editor
    {
        readonly ApplicationServices.Document document;
        internal Editor(ApplicationServices.Document document) { this.document = document; }

        // Where answers to prompts come from: the runner's script, or a test. Null cancels.
        public Func<string, string> Input { get; set; } = message => Console.In.ReadLine();

        public void WriteMessage(string message) => Console.Write(message);

        string Ask(string message)
        {
            Console.Write(message);
            string answer = Input(message);
            Console.WriteLine(answer == null ? "" : " " + answer);
            return answer?.Trim();
        }

        public PromptPointResult GetPoint(string message)
        {
            while (true)
            {
                string a = Ask(message);
                if (string.IsNullOrEmpty(a)) return new PromptPointResult { Status = PromptStatus.Cancel };
                var p = a.Split(',').Select(s => double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out var v) ? (double?)v : null).ToArray();
                if (p.Length >= 2 && p.Length <= 3 && p.All(v => v.HasValue))
                    return new PromptPointResult { Status = PromptStatus.OK, Value = new Point3d(p[0].Value, p[1].Value, p.Length == 3 ? p[2].Value : 0) };
                WriteMessage("\nInvalid point.");
            }
        }

        public PromptIntegerResult GetInteger(PromptIntegerOptions options)
        {
            string message = options.Message + (options.UseDefaultValue ? " <" + options.DefaultValue + ">" : "") + ": ";
            while (true)
            {
                string a = Ask(message);
                if (a == null) return new PromptIntegerResult { Status = PromptStatus.Cancel };
                if (a == "")
                {
                    if (options.UseDefaultValue) return new PromptIntegerResult { Status = PromptStatus.OK, Value = options.DefaultValue };
                    if (options.AllowNone) return new PromptIntegerResult { Status = PromptStatus.None };
                }
                else if (int.TryParse(a, out int v))
                {
                    if (v < 0 && !options.AllowNegative) WriteMessage("\nValue must be positive.");
                    else if (v == 0 && !options.AllowZero) WriteMessage("\nValue must be nonzero.");
                    else return new PromptIntegerResult { Status = PromptStatus.OK, Value = v };
                    continue;
                }
                WriteMessage("\nRequires an integer value.");
            }
        }

        DBObject Find(string key) =>
            document.Database.FindByHandle(key) ?? document.Database.FindByName<Entity>(key);

        public PromptEntityResult GetEntity(PromptEntityOptions options)
        {
            while (true)
            {
                string a = Ask(options.Message);
                if (string.IsNullOrEmpty(a)) return new PromptEntityResult { Status = PromptStatus.Cancel };
                var o = Find(a);
                if (!(o is Entity)) { WriteMessage("\nNo object found."); continue; }
                if (options.Allowed.Count > 0 && !options.Allowed.Contains(o.GetType())) { WriteMessage(options.RejectMessage); continue; }
                return new PromptEntityResult { Status = PromptStatus.OK, ObjectId = o.Id };
            }
        }

        public PromptSelectionResult GetSelection(PromptSelectionOptions options, SelectionFilter filter)
        {
            string a = Ask(options.MessageForAdding + ": ");
            var names = filter.Values.Where(v => v.TypeCode == (short)DxfCode.Start).Select(v => v.Value.ToString()).ToList();
            // Instead of taking a pick by the user, the answer is read as handles or names
            // separated by spaces or commas, or as "ALL" for everything in model space.
            IEnumerable<DBObject> picked = string.Equals(a, "ALL", StringComparison.OrdinalIgnoreCase)
                ? document.Database.ModelSpace.Children
                : (a ?? "").Split(new[] { ' ', ',' }, StringSplitOptions.RemoveEmptyEntries).Select(Find).Where(o => o != null);
            var ids = picked.OfType<Entity>().Where(e => names.Count == 0 || names.Contains(e.DxfName)).Select(e => e.Id).ToArray();
            return ids.Length == 0
                ? new PromptSelectionResult { Status = PromptStatus.Error }
                : new PromptSelectionResult { Status = PromptStatus.OK, Value = new SelectionSet(ids) };
        }
    }
}

namespace Autodesk.AutoCAD.ApplicationServices
{
    using Autodesk.AutoCAD.EditorInput;

    public class TransactionManager : DatabaseServices.TransactionManager { }

    public enum DocumentLockMode { NotLocked, Write }

    public sealed class DocumentLock : IDisposable
    {
        Document document;
        internal DocumentLock(Document document) { this.document = document; document.Locks++; }
        public void Dispose() { if (document != null) document.Locks--; document = null; }
    }

    public class Document
    {
        public Document() { Database = new Database(); Editor = new Editor(this); }
        public Database Database { get; }
        public Editor Editor { get; }
        public TransactionManager TransactionManager => (TransactionManager)Database.TransactionManager;
        internal int Locks;
        public DocumentLock LockDocument() => new DocumentLock(this);
        // The document stays locked until every lock that LockDocument gave is disposed.
        public DocumentLockMode LockMode() => Locks > 0 ? DocumentLockMode.Write : DocumentLockMode.NotLocked;
    }

    public class DocumentCollection
    {
        public Document MdiActiveDocument { get; set; }
        // Opens a new empty drawing (layer "0", model space) and makes it the active document.
        public Document Add(string templateFileName)
        {
            // The templateFileName argument is ignored, so every new drawing starts empty, whereas
            // AutoCAD builds it from the template.
            MdiActiveDocument = new Document();
            Civil.ApplicationServices.CivilApplication.ActiveDocument = new Civil.ApplicationServices.CivilDocument(MdiActiveDocument.Database);
            return MdiActiveDocument;
        }
    }

    public class StatusBar
    {
        /// <summary>
        /// This does nothing, whereas AutoCAD redraws the status bar.
        /// </summary>
        public void Update() { }
    }

    public static class Application
    {
        public static DocumentCollection DocumentManager => Core.Application.DocumentManager;
        public static StatusBar StatusBar { get; } = new StatusBar();
        public static System.Windows.Forms.DialogResult ShowModalDialog(System.Windows.Forms.Form formToShow) => formToShow.ShowDialog();
    }
}

namespace Autodesk.AutoCAD.ApplicationServices.Core
{
    public static class Application
    {
        public static DocumentCollection DocumentManager { get; } = new DocumentCollection();
    }
}
