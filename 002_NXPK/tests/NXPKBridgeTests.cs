/*
 * Builds a cylinder body, makes its NX object, and checks that NX tags of the body, faces and
 * edges map back to the same kernel wrappers.
 */
using System.Linq;
using NXOpen;
using NXPK;
using PK;
using Xunit;
using static NXPKTests;

public class NXPKBridgeTests
{
    [Fact]
    public void ABodyCrossesToNXAndBack()
    {
        var body = MakeCylinder(3).MakeSolidBody(0, 2);
        // A new body has no NX object until CreateNxTag is called.
        Assert.Equal(Tag.Null, body.NxTag);
        var nxTag = body.CreateNxTag();
        Assert.Equal((nxTag, nxTag), (body.NxTag, body.NxObejct.Tag));
        Assert.Equal(body, Assert.IsType<Body>(PKObject.GetPsObject(nxTag)));

        var top = body.Faces[2];
        Assert.Equal(top, Assert.IsType<Face>(PKObject.GetPsObject(top.NxObejct.Tag)));
        var edge = body.FirstEdge;
        Assert.Equal(edge, Assert.IsType<Edge>(PKObject.GetPsObject(edge.NxTag)));
        var nxTags = body.Faces.Select(face => face.NxTag).Concat(body.Edges.Select(e => e.NxTag)).Append(nxTag);
        // Six is three faces plus two edges plus the body itself, each with its own non-null tag.
        Assert.Equal(6, nxTags.Distinct().Count(tag => tag != Tag.Null));

        var curve = PKObject.CreateTrimmedCurve(edge.NxTag);
        Assert.Equal(CLASS_t.circle, curve.Class);
        // The trimmed curve is a new copy, so it is a different entity from the edge's own curve.
        Assert.NotEqual(edge.Curve, curve);
    }
}
