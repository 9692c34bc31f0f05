// Stand-ins for the shapes of the Primitive3DSurfaces library (see Primitive3D.cs), each a mesh in
// its own unit frame, as the Workspace callers scale and turn them: round shapes stand on the
// Y axis, flat ones lie in the X-Y plane facing +Z, and the text box lies in the Y-Z plane.
using System;
using System.Windows.Media.Media3D;

namespace Primitive3DSurfaces
{
    /// <summary>
    /// A sphere of radius 1 about the origin.
    /// </summary>
    public class Sphere3D : Primitive3D
    {
        public Sphere3D() : base(Make(), false) { }

        private static MeshGeometry3D Make()
        {
            MeshGeometry3D mesh = new MeshGeometry3D();
            Func<double, double, Point3D> p = (u, v) => new Point3D(Math.Sin(Math.PI * v) * Math.Cos(2 * Math.PI * u),
                                                                    Math.Cos(Math.PI * v),
                                                                    -Math.Sin(Math.PI * v) * Math.Sin(2 * Math.PI * u));
            AddGrid(mesh, Slices, Slices / 2, p, (u, v) => (Vector3D)p(u, v));
            return mesh;
        }
    }

    /// <summary>
    /// A closed cylinder of radius 1 along Y, from y = -1 to y = 1.
    /// </summary>
    public class Cylinder3D : Primitive3D
    {
        public Cylinder3D() : base(Make(), false) { }

        private static MeshGeometry3D Make()
        {
            MeshGeometry3D mesh = new MeshGeometry3D();
            AddGrid(mesh, Slices, 1,
                (u, v) => new Point3D(Math.Cos(2 * Math.PI * u), 2 * v - 1, Math.Sin(2 * Math.PI * u)),
                (u, v) => new Vector3D(Math.Cos(2 * Math.PI * u), 0, Math.Sin(2 * Math.PI * u)));
            AddCap(mesh, 1, true);
            AddCap(mesh, -1, false);
            return mesh;
        }
    }

    /// <summary>
    /// A closed cone with its tip at the origin pointing to +Y, its base of radius 1 at y = -2.
    /// </summary>
    public class Cone3D : Primitive3D
    {
        public Cone3D() : base(Make(), false) { }

        private static MeshGeometry3D Make()
        {
            MeshGeometry3D mesh = new MeshGeometry3D();
            AddGrid(mesh, Slices, 1,
                (u, v) => new Point3D(v * Math.Cos(2 * Math.PI * u), -2 * v, -v * Math.Sin(2 * Math.PI * u)),
                (u, v) => new Vector3D(2 * Math.Cos(2 * Math.PI * u) / Math.Sqrt(5), 1 / Math.Sqrt(5), -2 * Math.Sin(2 * Math.PI * u) / Math.Sqrt(5)));
            AddCap(mesh, -2, false);
            return mesh;
        }
    }

    /// <summary>
    /// A double-sided sector of the unit disc in the X-Y plane, facing +Z: it starts on +X and turns
    /// toward +Y by s_Degrees, as it stands when the disc is made.
    /// </summary>
    public class FlatDisc3D : Primitive3D
    {
        public static double s_Degrees = 360;

        public FlatDisc3D() : base(Make(s_Degrees), true) { }

        private static MeshGeometry3D Make(double degrees)
        {
            MeshGeometry3D mesh = new MeshGeometry3D();
            double a = degrees * Math.PI / 180;
            AddGrid(mesh, Slices, 1,
                (u, v) => new Point3D(v * Math.Cos(a * u), v * Math.Sin(a * u), 0),
                (u, v) => new Vector3D(0, 0, 1));
            return mesh;
        }
    }

    /// <summary>
    /// A textured unit square about the origin in the X-Y plane, facing +Z. The texture's top lies
    /// on -Y and its left on +X, so once FlatShape3D turns +Z onto a wall's normal, and +Y down,
    /// the picture stands upright for a viewer in front.
    /// </summary>
    public class Rectangle3D : Primitive3D
    {
        public Rectangle3D() : this(false) { }

        protected Rectangle3D(bool doubleSided) : base(Make(), doubleSided) { }

        private static MeshGeometry3D Make()
        {
            MeshGeometry3D mesh = new MeshGeometry3D();
            AddGrid(mesh, 1, 1, (u, v) => new Point3D(0.5 - u, v - 0.5, 0), (u, v) => new Vector3D(0, 0, 1));
            return mesh;
        }
    }

    /// <summary>
    /// The unit square of Rectangle3D, seen from both sides.
    /// </summary>
    public class DoubleSidedRect3D : Rectangle3D
    {
        public DoubleSidedRect3D() : base(true) { }
    }

    /// <summary>
    /// A double-sided unit square about the origin in the Y-Z plane, facing +X, for a text brush:
    /// the text runs along +Y with its top on +Z.
    /// </summary>
    public class TextBox3D : Primitive3D
    {
        public TextBox3D() : base(Make(), true) { }

        private static MeshGeometry3D Make()
        {
            MeshGeometry3D mesh = new MeshGeometry3D();
            AddGrid(mesh, 1, 1, (u, v) => new Point3D(0, u - 0.5, 0.5 - v), (u, v) => new Vector3D(1, 0, 0));
            return mesh;
        }
    }
}
