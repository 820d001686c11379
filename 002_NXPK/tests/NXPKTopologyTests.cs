/*
 * Tests of topology. Surface and point makers build bodies, a cylinder body is walked through its
 * faces, edges, loops, fins, regions and shells, TOPOL_t tags convert to the matching wrapper
 * class, and bodies with ring edges or no faces give empty results.
 */
using System.Linq;
using NXPK;
using PK;
using Xunit;
using static NXPKTests;

public class NXPKTopologyTests
{
    [Fact]
    public void MakersBuildBodiesOnTheirSurfaces()
    {
        var cylinder = MakeCylinder(2);
        // The extents run along the axis from Origin, so the end planes lie at z=3-1=2 with normal
        // -Z and at z=3+4=7 with normal +Z.
        var body = cylinder.MakeSolidBody(-1, 4);
        // After the body is made, the cylinder surface carries the side face, and the body is its
        // Part.
        Assert.Equal(new[] { body.FirstFace }, cylinder.Faces);
        Assert.Equal(body, cylinder.Part);
        var ends = body.Faces.Skip(1).Select(face => Assert.IsType<Plane>(face.Surface).Ask()).ToArray();
        Assert.Equal((Origin.Z - 1, -1.0, Origin.Z + 4, 1.0), (ends[0].Point.Z, ends[0].Normal.Z, ends[1].Point.Z, ends[1].Normal.Z));

        var cone = Cone.Create(new ConeSf { Point = Origin, Normal = Z, ReferenceDirection = X, Radius = 1, SemiAngle = 0.25 });
        Assert.Equal(0.25, Assert.IsType<Cone>(cone.MakeSolidBody(0, 2).FirstFace.Surface).Ask().SemiAngle);
        var sphere = Sphere.Create(new SphereSf { Point = Origin, Normal = Z, ReferenceDirection = X, Radius = 3 }).MakeSolidBody();
        Assert.Equal(3.0, Assert.IsType<Sphere>(Assert.Single(sphere.Faces).Surface).Ask().Radius);
        var torus = Torus.Create(new TorusSf { Point = Origin, Normal = Z, ReferenceDirection = X, MajorRadius = 4, MinorRadius = 1 }).MakeSolidBody();
        Assert.Equal(1.0, Assert.IsType<Torus>(Assert.Single(torus.Faces).Surface).Ask().MinorRadius);
        // The torus body's single face has no edges.
        Assert.Empty(torus.Edges);

        var point = Point.CreatepPoint(new Point3D(7, 8, 9));
        // The minimum body holds one vertex at the point, and that vertex becomes the point's
        // Vertex.
        var minimum = point.MakeMinimumBody();
        var vertex = Assert.Single(minimum.Vertices);
        Assert.Equal((vertex, minimum), (point.Vertex, point.Part));
        Assert.Equal(9.0, vertex.Point.Coordinates.Z);
    }

    [Fact]
    public void WalkACylinderBody()
    {
        var body = MakeCylinder(2).MakeSolidBody(0, 5);
        // Faces come in the order side, bottom, top; the Next chain ends in null after top.
        Face side = body.FirstFace, bottom = side.Next, top = bottom.Next;
        Assert.Null(top.Next);
        Assert.Equal(new[] { side, bottom, top }, body.Faces);
        // Two ring edges, each with two fins. The side face has loops of its own alongside one
        // outer loop on each end. The body has two regions and one shell.
        Assert.Equal((2, 4, 4, 2, 1), (body.Edges.Length, body.Loops.Length, body.Fins.Length, body.Regions.Length, body.Shells.Length));

        Assert.Equal(new[] { bottom, top }, side.AskFacesAdjacent(false));
        Assert.Equal(new[] { side }, Face.AskFacesAdjacent(new[] { top, bottom }, true));
        // The side and top share exactly one edge, the body's second edge.
        var edge = Assert.Single(side.FindCommonEdges(top));
        Assert.Equal((body.FirstEdge.Next, body), (edge, edge.Body));
        Assert.Equal(new[] { side, top }, edge.Faces);
        Assert.Equal(new[] { edge }, top.FindOuterLoop().Edges);
        Assert.Equal(LoopType.Outer, top.FirstLoop.Type);
        // The side face's loops are Winding, so FindOuterLoop finds no outer loop and returns
        // null.
        Assert.Equal((LoopType.Winding, (Loop)null), (side.FirstLoop.Type, side.FindOuterLoop()));

        // The top edge meets at a right angle: with argument 89 it stays Convex, with 91 it counts
        // as SmoothConvex.
        var convexity = (edge.AskConvexity(), edge.AskConvexity(89), edge.AskConvexity(91));
        Assert.Equal((Edge.EdgeConvexity.Convex, Edge.EdgeConvexity.Convex, Edge.EdgeConvexity.SmoothConvex), convexity);
        var type = edge.AskType();
        // A closed circle edge reports Ring as its vertex type.
        Assert.Equal((Edge.VertexTypes.Ring, Enclosure.On, Edge.FinTypes.Normal), (type.VertexType, type.Enclosure, type.FinType));

        // Each TOPOL_t tag converts to the wrapper matching its kernel class.
        Assert.IsType<Body>((Topol)(TOPOL_t)body.Tag);
        Assert.IsType<Face>((Topol)(TOPOL_t)side.Tag);
        Assert.IsType<Edge>((Topol)(TOPOL_t)edge.Tag);
        Assert.IsType<Loop>((Topol)(TOPOL_t)side.FirstLoop.Tag);
        Assert.IsType<Fin>((Topol)(TOPOL_t)edge.Fins[0].Tag);
        Assert.IsType<Shell>((Topol)(TOPOL_t)body.Shells[0].Tag);
        Assert.IsType<Region>((Topol)(TOPOL_t)body.Regions[0].Tag);
    }

    [Fact]
    public void EdgeVerticesDropTheNullEndsOfARing()
    {
        // A ring edge has null vertices at both ends, and these are left out of Vertices.
        Assert.Empty(MakeCylinder(1).MakeSolidBody(0, 1).FirstEdge.Vertices);
    }

    [Fact]
    public void FaceShellsGiveOneShellWhenBothSidesAreInIt()
    {
        var body = MakeCylinder(1).MakeSolidBody(0, 1);
        // Both sides of the side face lie in the body's one shell, so the face reports that shell
        // once.
        Assert.Equal(body.Shells, body.FirstFace.Shells);
    }

    [Fact]
    public void ABodyWithNoFacesGivesEmptyArrays()
    {
        var minimum = Point.CreatepPoint(Origin).MakeMinimumBody();
        Assert.Empty(minimum.Faces);
        Assert.Empty(minimum.Edges);
        Assert.Empty(minimum.Loops);
        Assert.Null(minimum.FirstFace);
        // The lone vertex of a minimum body reports the same shells as the body.
        Assert.Equal(minimum.Shells, minimum.Vertices[0].Shells);
    }
}
