namespace NXPK
{
    /// <summary>
    /// Plain data holder for cone surface parameters; holds no kernel tag.
    /// </summary>
    public struct ConeSf
    {
        public Point3D Point;
        public Vector3D Normal;
        public Vector3D ReferenceDirection;
        public double Radius;
        public double SemiAngle;
    }
    /// <summary>
    /// Cylinder counterpart of ConeSf without a semi-angle.
    /// </summary>
    public struct CylinderSf
    {
        public Point3D Point;
        public Vector3D Normal;
        public Vector3D ReferenceDirection;
        public double Radius;
    }
    /// <summary>
    /// Sphere parameters: the centre, the pole axis, the u=0 direction and the radius.
    /// </summary>
    public struct SphereSf
    {
        public Point3D Point;
        public Vector3D Normal;
        public Vector3D ReferenceDirection;
        public double Radius;
    }
    /// <summary>
    /// Torus parameters: the centre, the axis, the u=0 direction and the two radii.
    /// </summary>
    public struct TorusSf
    {
        public Point3D Point;
        public Vector3D Normal;
        public Vector3D ReferenceDirection;
        public double MajorRadius;
        public double MinorRadius;
    }
    /// <summary>
    /// Swept surface parameters: the profile curve and the direction it is swept along.
    /// </summary>
    public struct SweptSf
    {
        public Curve Curve;
        public Vector3D Drection;
    }
    /// <summary>
    /// Spun surface parameters: the profile curve and the axis, by a point and a direction.
    /// </summary>
    public struct RevolveSf
    {
        public Curve Curve;
        public Point3D Point;
        public Vector3D Normal;
    }
}
