// Stand-in for Primitive3D, the base of the Primitive3DSurfaces library of WPF 3-D shapes that
// Workspace draws with, which is not to be had. Each shape is a ModelVisual3D holding one
// GeometryModel3D whose mesh its constructor builds: callers set Transform (inherited) and
// Material, and HitTest tells whether a model hit in the viewport is this shape's.
using System;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;

namespace Primitive3DSurfaces
{
    public abstract class Primitive3D : ModelVisual3D
    {
        private readonly GeometryModel3D m_Model = new GeometryModel3D();
        private readonly bool m_DoubleSided;

        protected Primitive3D(MeshGeometry3D mesh, bool doubleSided)
        {
            m_Model.Geometry = mesh;
            m_DoubleSided = doubleSided;
            Content = m_Model;
        }

        /// <summary>
        /// The material of the front faces; a double-sided shape wears it on its back faces too.
        /// </summary>
        public Material Material
        {
            get { return m_Model.Material; }
            set
            {
                m_Model.Material = value;
                if (m_DoubleSided)
                    m_Model.BackMaterial = value;
            }
        }

        public bool HitTest(ref GeometryModel3D geo)
        {
            return geo == m_Model;
        }

        /// <summary>
        /// Adds a grid of nu by nv quads: p(u, v), for u and v from 0 to 1, gives each point, n(u, v)
        /// its normal, and (u, v) is its texture coordinate. Front faces look toward dp/dv x dp/du,
        /// so a texture shows upright from the front when u runs right and v down.
        /// </summary>
        protected static void AddGrid(MeshGeometry3D mesh, int nu, int nv, Func<double, double, Point3D> p, Func<double, double, Vector3D> n)
        {
            int start = mesh.Positions.Count;
            for (int i = 0; i <= nu; i++)
                for (int j = 0; j <= nv; j++)
                {
                    double u = (double)i / nu, v = (double)j / nv;
                    mesh.Positions.Add(p(u, v));
                    mesh.Normals.Add(n(u, v));
                    mesh.TextureCoordinates.Add(new Point(u, v));
                }
            for (int i = 0; i < nu; i++)
                for (int j = 0; j < nv; j++)
                {
                    // a is point (i, j) and b is point (i + 1, j); a + 1 and b + 1 are the next v.
                    int a = start + i * (nv + 1) + j, b = a + nv + 1;
                    mesh.TriangleIndices.Add(a); mesh.TriangleIndices.Add(b + 1); mesh.TriangleIndices.Add(b);
                    mesh.TriangleIndices.Add(a); mesh.TriangleIndices.Add(a + 1); mesh.TriangleIndices.Add(b + 1);
                }
        }

        /// <summary>
        /// Adds a flat unit disc at height y, facing +Y when up is set and -Y otherwise.
        /// </summary>
        protected static void AddCap(MeshGeometry3D mesh, double y, bool up)
        {
            AddGrid(mesh, Slices, 1,
                (u, v) => new Point3D((up ? 1 - v : v) * Math.Cos(2 * Math.PI * u), y, (up ? 1 - v : v) * Math.Sin(2 * Math.PI * u)),
                (u, v) => new Vector3D(0, up ? 1 : -1, 0));
        }

        /// <summary>
        /// Steps around the round shapes.
        /// </summary>
        protected const int Slices = 32;
    }
}
