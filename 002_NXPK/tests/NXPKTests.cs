/*
 * Unit tests of the geometry wrappers. Each analytic surface is written and read back, points and
 * vectors are checked against tolerances and a transform, entity properties and copies are
 * inspected, tags are converted to typed wrappers, and kernel error codes surface as PKException.
 * The shared helpers below are used by the other test classes through a static import.
 */
using NXPK;
using PK;
using Xunit;

// The kernel stand-in keeps one entity table for the process, as the kernel keeps one session.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

public class NXPKTests
{
    /// <summary>
    /// Origin is deliberately off (0,0,0), so a base point that is dropped or zeroed shows up in
    /// the checks.
    /// </summary>
    internal static readonly Point3D Origin = new Point3D(1, 2, 3);
    internal static readonly Vector3D Z = new Vector3D(0, 0, 1), X = new Vector3D(1, 0, 0);

    /// <summary>
    /// Gives a cylinder whose axis is Z through Origin, with X as reference. A negative radius
    /// throws bad_value.
    /// </summary>
    internal static Cylinder MakeCylinder(double radius) =>
        Cylinder.Create(new CylinderSf { Point = Origin, Normal = Z, ReferenceDirection = X, Radius = radius });

    [Fact]
    public void EachSurfaceReadsBackItsForm()
    {
        var y = new Vector3D(0, 1, 0);
        var plane = new PlaneSf { Point = Origin, Normal = X, ReferenceDirection = y };
        var cylinder = new CylinderSf { Point = new Point3D(-4, 0, 1), Normal = y, ReferenceDirection = Z, Radius = 0.75 };
        var cone = new ConeSf { Point = Origin, Normal = Z, ReferenceDirection = X, Radius = 1.5, SemiAngle = 0.25 };
        var sphere = new SphereSf { Point = new Point3D(5, 6, 7), Normal = X, ReferenceDirection = Z, Radius = 4 };
        var torus = new TorusSf { Point = Origin, Normal = y, ReferenceDirection = X, MajorRadius = 5, MinorRadius = 2 };
        Assert.Equivalent(plane, Plane.Create(plane).Ask());
        Assert.Equivalent(cylinder, Cylinder.Create(cylinder).Ask());
        Assert.Equivalent(cone, Cone.Create(cone).Ask());
        Assert.Equivalent(sphere, Sphere.Create(sphere).Ask());
        Assert.Equivalent(torus, Torus.Create(torus).Ask());

        // The circular edge of a cylinder body serves as the profile curve for the swept and
        // revolved surfaces.
        var ring = MakeCylinder(1).MakeSolidBody(0, 1).FirstEdge.Curve;
        var swept = Swept.Create(new SweptSf { Curve = ring, Drection = Z }).Ask();
        var revolve = Revolve.Create(new RevolveSf { Curve = ring, Point = new Point3D(5, 0, 0), Normal = y }).Ask();
        // Ask hands back the wrapper of the same curve entity, so plain equality holds.
        Assert.Equal((ring, ring), (swept.Curve, revolve.Curve));
        Assert.Equivalent((Z, new Point3D(5, 0, 0), y), (swept.Drection, revolve.Point, revolve.Normal));
    }

    [Fact]
    public unsafe void PointsAndVectors()
    {
        var coordinates = Point.CreatepPoint(new Point3D(1, -2, 3.5)).Coordinates;
        Assert.Equal((1.0, -2.0, 3.5), (coordinates.X, coordinates.Y, coordinates.Z));

        var v = new Vector3D(1, 2, 3);
        // The equality tolerance lies between 1e-10, which is accepted, and 1e-6, which is
        // rejected.
        Assert.True(v.IsEqual(new Vector3D(1, 2, 3 + 1e-10)));
        Assert.False(v.IsEqual(new Vector3D(1, 2, 3 + 1e-6)));
        Assert.True(v.IsParallel(v.Scale(-2)));
        // Changing only Z by 0.001 is enough to break parallelism.
        Assert.False(v.IsParallel(new Vector3D(1, 2, 3.001)));
        Assert.True(new Vector3D(1e-10, 0, 0).IsZero());
        Assert.False(v.IsZero());

        // A quarter turn about Z, then a move of 10 along X, as the kernel's 4x4 matrix by rows.
        double[] matrix = { 0, -1, 0, 10, 1, 0, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1 };
        TRANSF_sf_t turnSf;
        // The loop copies all 16 entries in row order into the fixed matrix buffer.
        for (int i = 0; i < 16; i++) turnSf.matrix[i] = matrix[i];
        TRANSF_t turn;
        Assert.Equal(ERROR.code_t.no_errors, TRANSF.create(&turnSf, &turn));
        var moved = v.Transform(turn);
        // Trace for v=(1,2,3): the first row gives 0*1-1*2+0*3+10=8, which is 10-Y; the second row
        // gives X=1; the third gives Z=3.
        Assert.Equal((10 - v.Y, v.X, v.Z), (moved.X, moved.Y, moved.Z));

        // BOX_t converts to a six-element double array in its constructor's argument order.
        double[] box = new BOX_t(0, 1, 2, 3, 4, 5);
        Assert.Equal(new double[] { 0, 1, 2, 3, 4, 5 }, box);
    }

    [Fact]
    public void EntityFacts()
    {
        var cylinder = MakeCylinder(1);
        Assert.Equal(CLASS_t.cyl, cylinder.Class);
        Assert.Equal($"cylinder {cylinder.Identifier}", cylinder.Description);
        cylinder.UserField = 42;
        Assert.Equal(42, cylinder.UserField);
        Assert.True(cylinder.IsSurface && cylinder.IsGeom);
        Assert.False(cylinder.IsCurve || cylinder.IsTopol || cylinder.IsPart);
        Assert.True(Entity.IsEntity(cylinder));
        Assert.Empty(cylinder.OwningGroups);
        // The partition of the body made on the cylinder is also the cylinder's partition.
        Assert.Equal(Assert.IsType<Partition>(cylinder.MakeSolidBody(0, 1).Partition), cylinder.Partition);

        var copy = cylinder.Copy();
        Assert.NotEqual(cylinder.Identifier, copy.Identifier);
        // The copy keeps the class, but its user field starts at 0 and is not copied.
        Assert.Equal((CLASS_t.cyl, 0), (copy.Class, copy.UserField));
        // Converting the copy's tag back through CYL_t gives a usable Cylinder with the same
        // radius.
        Cylinder copied = (CYL_t)copy.Tag;
        Assert.Equal(1.0, copied.Ask().Radius);
    }

    [Fact]
    public void SurfaceConversionPicksTheWrapperOfTheKernelClass()
    {
        // Converting a SURF_t to Surface picks the subclass from the kernel class of the tag.
        Surface plane = (SURF_t)Plane.Create(new PlaneSf { Point = Origin, Normal = X, ReferenceDirection = Z }).Tag;
        Surface cone = (SURF_t)Cone.Create(new ConeSf { Point = Origin, Normal = Z, ReferenceDirection = X, Radius = 1, SemiAngle = 0.5 }).Tag;
        Surface sphere = (SURF_t)Sphere.Create(new SphereSf { Point = Origin, Normal = Z, ReferenceDirection = X, Radius = 4 }).Tag;
        Surface torus = (SURF_t)Torus.Create(new TorusSf { Point = Origin, Normal = Z, ReferenceDirection = X, MajorRadius = 5, MinorRadius = 2 }).Tag;
        Surface cylinder = (SURF_t)MakeCylinder(3).Tag;
        // A point tag still converts to a plain Surface, as the assertion below shows.
        Surface notASurface = (SURF_t)Point.CreatepPoint(Origin).Tag;

        Assert.Equal(1.0, Assert.IsType<Plane>(plane).Ask().Normal.X);
        Assert.Equal(0.5, Assert.IsType<Cone>(cone).Ask().SemiAngle);
        Assert.Equal(4.0, Assert.IsType<Sphere>(sphere).Ask().Radius);
        Assert.Equal((5.0, 2.0), (Assert.IsType<Torus>(torus).Ask().MajorRadius, ((Torus)torus).Ask().MinorRadius));
        Assert.Equal(3.0, Assert.IsType<Cylinder>(cylinder).Ask().Radius);
        Assert.IsType<Surface>(notASurface);
        // The null tag converts to a null reference rather than a wrapper.
        Assert.Null((Surface)SURF_t.@null);
    }

    [Fact]
    public void KernelErrorsBecomePKExceptionsWithTheirCode()
    {
        // Casting a cylinder's tag to Plane succeeds; only Ask fails, with wrong_entity.
        Plane notAPlane = (PLANE_t)MakeCylinder(1).Tag;
        var wrongClass = Assert.Throws<PKException>(() => notAPlane.Ask());
        Assert.Equal(((int)ERROR.code_t.wrong_entity, "2"), (wrongClass.ErrorCode, wrongClass.Message));

        // int.MaxValue names no entity, so IsEntity is false while reading Class throws
        // not_an_entity.
        Entity unknown = (ENTITY_t)int.MaxValue;
        Assert.False(Entity.IsEntity(unknown));
        Assert.Equal((int)ERROR.code_t.not_an_entity, Assert.Throws<PKException>(() => unknown.Class).ErrorCode);
        Assert.Equal((int)ERROR.code_t.bad_value, Assert.Throws<PKException>(() => MakeCylinder(-1)).ErrorCode);
    }

    [Fact]
    public void Vector3DPerpendicularAndUnitizeStopAtOneBillionth()
    {
        // Against X, a dot product of exactly 1e-9 still counts as perpendicular; 2e-9 does not.
        Assert.True(X.IsPerpendicular(new Vector3D(1e-9, 1, 0)));
        Assert.False(X.IsPerpendicular(new Vector3D(2e-9, 1, 0)));

        var unit = new Vector3D(3, 4, 0).Unitize();
        Assert.Equal(0.6, unit.X, 12);
        Assert.Equal(0.8, unit.Y, 12);
        // A vector of length 1e-9 unitizes to zero, while one of length 2e-9 becomes a unit
        // vector.
        Assert.Equal(0.0, new Vector3D(1e-9, 0, 0).Unitize().X);
        Assert.Equal(1.0, new Vector3D(2e-9, 0, 0).Unitize().X, 12);
    }
}
