// Usage: NXPK.Example <radius> <length>
// Makes a cylinder of that radius on the kernel, makes its solid body of that length, and prints
// each face's surface class (with the cylinder's radius and each plane's height), the body's edge
// count and each edge's convexity.
using System;
using System.Globalization;
using NXPK;

double radius = double.Parse(args[0], CultureInfo.InvariantCulture);
double length = double.Parse(args[1], CultureInfo.InvariantCulture);
var cylinder = Cylinder.Create(new CylinderSf
{
    Point = new Point3D(0, 0, 0),
    Normal = new Vector3D(0, 0, 1),
    ReferenceDirection = new Vector3D(1, 0, 0),
    Radius = radius,
});
var body = cylinder.MakeSolidBody(0, length);

foreach (var face in body.Faces)
    Console.WriteLine(face.Surface switch
    {
        Cylinder c => $"face {face.Identifier}: {c.Class}, radius {c.Ask().Radius}",
        Plane p => $"face {face.Identifier}: {p.Class} at z = {p.Ask().Point.Z}",
        var s => $"face {face.Identifier}: {s.Class}",
    });
Console.WriteLine($"{body.Edges.Length} edges");
foreach (var edge in body.Edges)
    Console.WriteLine($"edge {edge.Identifier}: {edge.AskConvexity()}");
