// Makes a solid cylinder on the kernel and prints its faces, edges and radius.
using System;
using NXPK;

var cylinder = Cylinder.Create(new CylinderSf
{
    Point = new Point3D(0, 0, 0),
    Normal = new Vector3D(0, 0, 1),
    ReferenceDirection = new Vector3D(1, 0, 0),
    Radius = 10,
});
var body = cylinder.MakeSolidBody(0, 25);

Console.WriteLine($"{body}: {body.Faces.Length} faces, {body.Edges.Length} edges");
foreach (var face in body.Faces)
    Console.WriteLine($"  {face} on {face.Surface.Description}, {face.Edges.Length} edges");
foreach (var edge in body.Edges)
    Console.WriteLine($"  {edge} between {edge.Faces[0]} and {edge.Faces[1]}: {edge.AskConvexity()}");
Console.WriteLine($"radius {((Cylinder)body.FirstFace.Surface).Ask().Radius}");
