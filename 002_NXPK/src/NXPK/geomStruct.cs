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
}
