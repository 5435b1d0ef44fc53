using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;
using Xunit;

namespace NSV.Tests;

public class NSVLibUtilsTests
{
    // A 10 x 10 room whose top wall bows out as a half circle (bulge 1 from (10,10) to (0,10),
    // reaching y = 15): the bow is inside, the wall itself counts as inside, and an open outline
    // is closed through its first vertex. The region of the room answers the same.
    [Theory]
    [InlineData(5, 12, true)]
    [InlineData(1.5, 12.5, true)]
    [InlineData(1, 14, false)]
    [InlineData(5, 16, false)]
    [InlineData(10, 5, true)]
    [InlineData(11, 5, false)]
    public void APointIsInsideARoomWithAnArcWallAsTheArcBounds(double x, double y, bool inside)
    {
        var point = new Point3d(x, y, 0);
        (double, double, double)[] walls = [(0, 0, 0), (10, 0, 0), (10, 10, 1), (0, 10, 0)];
        Assert.Equal(inside, Room(true, walls).IsPointInside(point));
        Assert.Equal(inside, Room(false, walls).IsPointInside(point));
        Assert.Equal(inside, RegionUtils.CreateRegionFromCurve(Room(true, walls)).IsPointInside(point));
    }

    // An L-shaped room: a line from one arm to the other has both ends inside yet crosses the notch.
    [Fact]
    public void ALineWithBothEndsInsideAnLShapedRoomStillLeavesIt()
    {
        var room = RegionUtils.CreateRegionFromCurve(Room(true, (0, 0, 0), (10, 0, 0), (10, 4, 0), (4, 4, 0), (4, 10, 0), (0, 10, 0)));
        var acrossTheNotch = new Line(new Point3d(8, 2, 0), new Point3d(2, 8, 0));
        var alongTheArm = new Line(new Point3d(1, 2, 0), new Point3d(9, 2, 0));

        Assert.False(acrossTheNotch.IsLineCompletelyInside(room));
        Assert.True(Check.IsLineInside(acrossTheNotch, room));
        Assert.True(alongTheArm.IsLineCompletelyInside(room));
    }

    // XData is kept as "key:value" under the application, which is registered when new; a key or an
    // application the object lacks reads "Not Set" (015's hidden-block search relies on it).
    [Fact]
    public void XDataIsReadBackByKeyAndAMissingEntryReadsNotSet()
    {
        using var db = new Database(true, true);
        ObjectId id;
        using (var tr = db.TransactionManager.StartTransaction())
        {
            var space = (BlockTableRecord)tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite);
            var line = new Line(Point3d.Origin, new Point3d(1, 0, 0));
            id = space.AppendEntity(line);
            tr.AddNewlyCreatedDBObject(line, true);
            XDataUtil.SetXdata(tr, line, "FindACA", new Dictionary<string, string> { { "type", "BBox" }, { "spacing", "4.6" } });
            tr.Commit();
        }
        using (var tr = db.TransactionManager.StartTransaction())
        {
            Assert.Equal("BBox", XDataUtil.ReadXData(tr, id, "FindACA", "type"));
            Assert.Equal("4.6", XDataUtil.ReadXData(tr, id, "FindACA", "spacing"));
            Assert.Equal("Not Set", XDataUtil.ReadXData(tr, id, "FindACA", "isHidden"));
            Assert.Equal("Not Set", XDataUtil.ReadXData(tr, id, "NSVCleanBlocks", "isHidden"));
        }
        Assert.Contains(new TypedValue((int)DxfCode.ExtendedDataAsciiString, "type:BBox"), XDataUtil.ReadXData(id, "FindACA"));
    }

    private static Polyline Room(bool closed, params (double X, double Y, double Bulge)[] vertices)
    {
        var room = new Polyline();
        foreach (var (x, y, bulge) in vertices) room.AddVertexAt(room.NumberOfVertices, new Point2d(x, y), bulge, 0, 0);
        room.Closed = closed;
        return room;
    }
}
