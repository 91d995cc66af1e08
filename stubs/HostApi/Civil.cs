// Stand-in for the host's civil-engineering .NET API: only the types and members that the plug-ins
// call, kept in the in-memory drawing of AutoCAD.cs. It is not the host's code.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Civil.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;
using Autodesk.Civil.Settings;

namespace Autodesk.Civil.ApplicationServices
{
    public static class CivilApplication
    {
        /// <summary>
        /// Null until it is assigned here, whereas in Civil 3D this property is read-only and gives
        /// the civil document of the active drawing.
        /// </summary>
        public static CivilDocument ActiveDocument { get; set; }
    }

    public class CivilDocument
    {
        internal readonly Database Database;
        public CivilDocument(Database database)
        {
            Database = database;
            PointGroups = new PointGroupCollection(database);
            CogoPoints = new CogoPointCollection(this);
        }
        public PointGroupCollection PointGroups { get; }
        public CogoPointCollection CogoPoints { get; }
        public SettingsRoot Settings { get; } = new SettingsRoot();

        ObjectIdCollection Ids<T>() => new ObjectIdCollection(Database.Objects.OfType<T>().Cast<DBObject>().Select(o => o.Id).ToArray());
        public ObjectIdCollection GetAlignmentIds() => Ids<Alignment>();
        public ObjectIdCollection GetSurfaceIds() => Ids<Surface>();
        public ObjectIdCollection GetPipeNetworkIds() => Ids<Network>();
    }
}

namespace Autodesk.Civil.Settings
{
    public enum SettingsObjectLayerType { Alignment, Profile }

    public class Property<T>
    {
        public T Value { get; set; }
    }

    public class SettingsObjectLayer
    {
        /// <summary>
        /// This is always the layer named 0 of the active drawing, and GetObjectLayerSetting
        /// ignores the type it is asked for, whereas in Civil 3D each object type gets the layer
        /// set for it in the drawing's settings.
        /// </summary>
        public ObjectId LayerId => Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.Layers.First(l => l.Name == "0").Id;
    }

    public class SettingsObjectLayers
    {
        public SettingsObjectLayer GetObjectLayerSetting(SettingsObjectLayerType settingsType) => new SettingsObjectLayer();
    }

    public class SettingsDrawing
    {
        public SettingsObjectLayers ObjectLayerSettings { get; } = new SettingsObjectLayers();
    }

    public class SettingsStyles
    {
        public Property<ObjectId> ProfileStyleId { get; } = new Property<ObjectId>();
        public Property<ObjectId> ProfileLabelSetId { get; } = new Property<ObjectId>();
        public Property<ObjectId> AlignmentStyleId { get; } = new Property<ObjectId>();
        public Property<ObjectId> AlignmentLabelSetId { get; } = new Property<ObjectId>();
    }

    public abstract class SettingsAmbient
    {
        public SettingsStyles StyleSettings { get; } = new SettingsStyles();
    }

    public class SettingsCmdCreateProfileLayout : SettingsAmbient { }
    public class SettingsCmdCreateAlignmentLayout : SettingsAmbient { }

    public class SettingsRoot
    {
        readonly Dictionary<Type, object> settings = new Dictionary<Type, object>();
        public SettingsDrawing DrawingSettings { get; } = new SettingsDrawing();
        public T GetSettings<T>() where T : SettingsAmbient, new()
        {
            if (!settings.TryGetValue(typeof(T), out var s)) settings[typeof(T)] = s = new T();
            return (T)s;
        }
    }
}

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public class GraphStyle
    {
        public double VerticalExaggeration { get; set; } = 1;
    }

    public class ProfileViewStyle : DBObject
    {
        public GraphStyle GraphStyle { get; } = new GraphStyle();
    }
}

namespace Autodesk.Civil.DatabaseServices
{
    using Autodesk.Civil.ApplicationServices;

    public class StandardPointGroupQuery
    {
        public string IncludeRawDescriptions { get; set; } = "";
    }

    public class PointGroup : DBObject
    {
        StandardPointGroupQuery query = new StandardPointGroupQuery();
        readonly List<CogoPoint> members = new List<CogoPoint>();
        public string Name { get; internal set; }
        public void SetQuery(StandardPointGroupQuery query) { this.query = query; }
        public IReadOnlyList<CogoPoint> Points => members;

        // The query's raw descriptions are a comma-separated list of patterns, with * for any text.
        public void Update()
        {
            var patterns = query.IncludeRawDescriptions.Split(',').Where(s => s.Trim() != "")
                .Select(s => new Regex("^" + Regex.Escape(s.Trim()).Replace("\\*", ".*") + "$")).ToList();
            members.Clear();
            members.AddRange(Database.Objects.OfType<CogoPoint>().Where(p => patterns.Any(r => r.IsMatch(p.RawDescription))));
        }
        public override string Describe() => "PointGroup " + Name + " query=\"" + query.IncludeRawDescriptions + "\" points=" + string.Join(",", members.Select(p => p.PointNumber));
    }

    public class PointGroupCollection : IEnumerable
    {
        readonly Database database;
        internal PointGroupCollection(Database database) { this.database = database; }
        IEnumerable<PointGroup> Groups => database.Objects.OfType<PointGroup>();
        public ObjectId Add(string name)
        {
            if (Groups.Any(g => g.Name == name)) throw new ArgumentException("A point group with the name " + name + " already exists.");
            return database.Add(new PointGroup { Name = name }, null);
        }
        public void UpdateAllPointGroups() { foreach (var g in Groups.ToList()) g.Update(); }
        public IEnumerator GetEnumerator() => Groups.Select(g => (object)g.Id).ToList().GetEnumerator();
    }

    public class CogoPoint : AutoCAD.DatabaseServices.Entity
    {
        public uint PointNumber { get; internal set; }
        public double Easting { get; set; }
        public double Northing { get; set; }
        public double Elevation { get; set; }
        public string RawDescription { get; set; }
        public override string DxfName => "AECC_COGO_POINT";
        public override string Describe() => "CogoPoint " + PointNumber + " E=" + Easting + " N=" + Northing + " Z=" + Elevation + " \"" + RawDescription + "\"";
    }

    public class CogoPointCollection
    {
        readonly CivilDocument doc;
        uint next = 1;
        internal CogoPointCollection(CivilDocument doc) { this.doc = doc; }
        /// <summary>
        /// useNextPointNumSetting is ignored here: numbers always come from this collection's own
        /// counter, which starts at 1. In Civil 3D, true takes the number from the drawing's next
        /// point number setting.
        /// </summary>
        public ObjectIdCollection Add(Point3dCollection points, string description, bool useNextPointNumSetting)
        {
            var ids = new ObjectIdCollection();
            foreach (var p in points)
                ids.Add(doc.Database.ModelSpace.AppendEntity(new CogoPoint { PointNumber = next++, Easting = p.X, Northing = p.Y, Elevation = p.Z, RawDescription = description }));
            return ids;
        }
    }

    public class AlignmentEntityCollection
    {
        internal readonly List<Point3d> Path = new List<Point3d>();
        public void AddFixedLine(Point3d startPoint, Point3d endPoint)
        {
            // Only the first call keeps its start point, so each later line is taken to begin
            // where the previous one ended. Civil 3D keeps both points of every fixed line.
            if (Path.Count == 0) Path.Add(startPoint);
            Path.Add(endPoint);
        }
    }

    public class Alignment : AutoCAD.DatabaseServices.Entity
    {
        public string Name { get; set; }
        public AlignmentEntityCollection Entities { get; } = new AlignmentEntityCollection();
        internal readonly ObjectIdCollection ProfileViews = new ObjectIdCollection(), Profiles = new ObjectIdCollection(), SampleLineGroups = new ObjectIdCollection();
        public override string DxfName => "AECC_ALIGNMENT";

        /// <summary>
        /// siteId, styleId and labelSetId are ignored here, and only the name and the layer's name
        /// are kept. Civil 3D applies the style and label set and places the alignment in the given
        /// site.
        /// </summary>
        public static ObjectId Create(CivilDocument document, string alignmentName, ObjectId siteId, ObjectId layerId, ObjectId styleId, ObjectId labelSetId)
        {
            string layer = ((LayerTableRecord)layerId.GetObject(OpenMode.ForRead)).Name;
            return document.Database.ModelSpace.AppendEntity(new Alignment { Name = alignmentName, Layer = layer });
        }

        public void AddProfileView(ObjectId profileViewId) => ProfileViews.Add(profileViewId);
        public ObjectIdCollection GetProfileViewIds() => new ObjectIdCollection(ProfileViews.ToArray());
        public ObjectIdCollection GetProfileIds() => new ObjectIdCollection(Profiles.ToArray());
        public ObjectIdCollection GetSampleLineGroupIds() => new ObjectIdCollection(SampleLineGroups.ToArray());

        // Station along the path of line segments at the foot of the nearest point; offset to the right is positive.
        public void StationOffset(double easting, double northing, ref double station, ref double offset)
        {
            double best = double.MaxValue, along = 0;
            var path = Entities.Path;
            for (int i = 0; i + 1 < path.Count; i++)
            {
                double dx = path[i + 1].X - path[i].X, dy = path[i + 1].Y - path[i].Y, len = Math.Sqrt(dx * dx + dy * dy);
                // t is clamped to 0..1, so a point past either end is measured to that end point
                // and still gets a station. Civil 3D throws for a point outside the alignment's
                // station range.
                double t = len == 0 ? 0 : Math.Max(0, Math.Min(1, ((easting - path[i].X) * dx + (northing - path[i].Y) * dy) / (len * len)));
                double fx = path[i].X + t * dx, fy = path[i].Y + t * dy, d = Math.Sqrt((easting - fx) * (easting - fx) + (northing - fy) * (northing - fy));
                if (d < best)
                {
                    best = d;
                    station = along + t * len;
                    offset = (dx * (northing - path[i].Y) - dy * (easting - path[i].X)) > 0 ? -d : d;
                }
                along += len;
            }
        }
        public override string Describe() => "Alignment " + Name + " layer=" + Layer + " path=" + string.Join(" ", Entities.Path);
    }

    public class ProfilePVI
    {
        public double Station { get; internal set; }
        public double Elevation { get; internal set; }
        public override string ToString() => "(" + Station + "," + Elevation + ")";
    }

    public class ProfilePVICollection : List<ProfilePVI>
    {
        public ProfilePVI AddPVI(double station, double elevation)
        {
            var pvi = new ProfilePVI { Station = station, Elevation = elevation };
            Add(pvi);
            Sort((a, b) => a.Station.CompareTo(b.Station));
            return pvi;
        }
    }

    public class Profile : AutoCAD.DatabaseServices.Entity
    {
        public string Name { get; set; }
        public ObjectId AlignmentId { get; private set; }
        public ProfilePVICollection PVIs { get; } = new ProfilePVICollection();
        public override string DxfName => "AECC_PROFILE";

        /// <summary>
        /// styleId and labelSetId are ignored here, whereas Civil 3D gives the new profile that
        /// style and label set.
        /// </summary>
        public static ObjectId CreateByLayout(string profileName, ObjectId alignmentId, ObjectId layerId, ObjectId styleId, ObjectId labelSetId)
        {
            var alignment = (Alignment)alignmentId.GetObject(OpenMode.ForWrite);
            string layer = ((LayerTableRecord)layerId.GetObject(OpenMode.ForRead)).Name;
            var id = alignment.Database.ModelSpace.AppendEntity(new Profile { Name = profileName, AlignmentId = alignmentId, Layer = layer });
            alignment.Profiles.Add(id);
            return id;
        }
        public override string Describe() => "Profile " + Name + " of " + ((Alignment)AlignmentId.Obj).Name + " layer=" + Layer + " PVIs=" + string.Join(" ", PVIs);
    }

    public class ProfileView : AutoCAD.DatabaseServices.Entity
    {
        public string Name { get; set; }
        public Point3d Location { get; set; }
        public double StationStart { get; set; }
        public double ElevationMin { get; set; }
        public ObjectId StyleId { get; set; }
        public override string DxfName => "AECC_PROFILE_VIEW";

        // The view's origin is at its start station and lowest elevation; heights are scaled by its style's exaggeration.
        public bool FindXYAtStationAndElevation(double station, double elevation, ref double x, ref double y)
        {
            double exaggeration = ((ProfileViewStyle)StyleId.GetObject(OpenMode.ForRead)).GraphStyle.VerticalExaggeration;
            x = Location.X + station - StationStart;
            y = Location.Y + (elevation - ElevationMin) * exaggeration;
            // Here only the start station and the minimum elevation bound a true result. Civil 3D
            // also checks the view's end station and maximum elevation.
            return station >= StationStart && elevation >= ElevationMin;
        }
        public override string Describe() => "ProfileView " + Name + " at " + Location + " start=" + StationStart + " min=" + ElevationMin;
    }

    public class SampleLineGroup : DBObject
    {
        public string Name { get; set; }
    }

    public abstract class Surface : AutoCAD.DatabaseServices.Entity
    {
        public string Name { get; set; }
        public int RebuildCount { get; private set; }
        /// <summary>
        /// This only counts calls, with no change to the triangles. In Civil 3D it rebuilds the
        /// surface from its definition.
        /// </summary>
        public void Rebuild() { RebuildCount++; }
    }

    public class TinSurfaceVertex
    {
        internal TinSurfaceVertex(Point3d location) { Location = location; }
        public Point3d Location { get; }
    }

    public class TinSurfaceEdge
    {
        internal TinSurfaceEdge(TinSurface surface, TinSurfaceVertex v1, TinSurfaceVertex v2) { Surface = surface; Vertex1 = v1; Vertex2 = v2; }
        public TinSurface Surface { get; }
        public TinSurfaceVertex Vertex1 { get; }
        public TinSurfaceVertex Vertex2 { get; }
        internal bool Joins(Point3d a, Point3d b) => (Vertex1.Location == a && Vertex2.Location == b) || (Vertex1.Location == b && Vertex2.Location == a);
        IEnumerable<TinSurfaceTriangle> Triangles => Surface.TriangleList.Where(t => t.Corners.Any(c => Joins(c.Item1, c.Item2)));
        public TinSurfaceTriangle Triangle1 => Triangles.FirstOrDefault();
        public TinSurfaceTriangle Triangle2 => Triangles.Skip(1).FirstOrDefault();
    }

    public class TinSurfaceTriangle
    {
        readonly TinSurface surface;
        readonly Point3d p1, p2, p3;
        internal TinSurfaceTriangle(TinSurface surface, Point3d p1, Point3d p2, Point3d p3) { this.surface = surface; this.p1 = p1; this.p2 = p2; this.p3 = p3; }
        internal IEnumerable<Tuple<Point3d, Point3d>> Corners => new[] { Tuple.Create(p1, p2), Tuple.Create(p2, p3), Tuple.Create(p3, p1) };
        TinSurfaceEdge Edge(Point3d a, Point3d b) => new TinSurfaceEdge(surface, new TinSurfaceVertex(a), new TinSurfaceVertex(b));
        public TinSurfaceEdge Edge1 => Edge(p1, p2);
        public TinSurfaceEdge Edge2 => Edge(p2, p3);
        public TinSurfaceEdge Edge3 => Edge(p3, p1);
        public override string ToString() => "[" + p1 + " " + p2 + " " + p3 + "]";
    }

    public class SurfaceBreakline
    {
        public SurfaceBreakline(Point3dCollection vertices) { Vertices = vertices; }
        public Point3dCollection Vertices { get; }
    }

    public class SurfaceOperationAddBreakline : List<SurfaceBreakline> { }

    public class SurfaceDefinitionBreaklines : List<SurfaceOperationAddBreakline> { }

    public class TinSurface : Surface
    {
        internal readonly List<TinSurfaceTriangle> TriangleList = new List<TinSurfaceTriangle>();
        public override string DxfName => "AECC_TIN_SURFACE";
        public SurfaceDefinitionBreaklines BreaklinesDefinition { get; } = new SurfaceDefinitionBreaklines();
        public IEnumerable<TinSurfaceTriangle> Triangles => TriangleList.ToList();
        public void AddTriangle(Point3d p1, Point3d p2, Point3d p3) => TriangleList.Add(new TinSurfaceTriangle(this, p1, p2, p3));

        // Deleting a line takes away the triangles on either side of it.
        public void DeleteLines(IEnumerable<TinSurfaceEdge> edges)
        {
            foreach (var e in edges.ToList())
                TriangleList.RemoveAll(t => t.Corners.Any(c => e.Joins(c.Item1, c.Item2)));
        }
        public override string Describe() => GetType().Name + " " + Name + " rebuilt=" + RebuildCount + " triangles=" + string.Join(" ", TriangleList);
    }

    public class TinVolumeSurface : TinSurface
    {
        public override string DxfName => "AECC_TIN_VOLUME_SURFACE";
    }

    public class Pipe : AutoCAD.DatabaseServices.Entity
    {
        public string Name { get; set; }
        public Point3d StartPoint { get; set; }
        public Point3d EndPoint { get; set; }
        public override string DxfName => "AECC_PIPE";
        public override string Describe() => "Pipe " + Name + " " + StartPoint + "-" + EndPoint;
    }

    public class Network : DBObject
    {
        internal readonly ObjectIdCollection Pipes = new ObjectIdCollection();
        public string Name { get; set; }
        public void AddPipe(ObjectId pipeId) => Pipes.Add(pipeId);
        public ObjectIdCollection GetPipeIds() => new ObjectIdCollection(Pipes.ToArray());
        public override string Describe() => "Network " + Name;
    }
}
