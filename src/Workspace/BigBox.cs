using System.Windows.Media;
using System.Windows.Media.Media3D;

namespace Workspace
{
    /// <summary>
    /// A box far larger than any scene, about the origin, seen from inside. With a transparent
    /// material it shows nothing, but every ray from the camera hits it, so the viewport gets its
    /// mouse events (camera control) wherever the pointer is, not only over the shapes.
    /// </summary>
    public class BigBox : ModelVisual3D
    {
        const double m_HalfSize = 1000000.0;
        private GeometryModel3D m_Model = new GeometryModel3D();

        public BigBox()
        {
            MeshGeometry3D mesh = new MeshGeometry3D();
            // Corner i has bit 0 for +X, bit 1 for +Y and bit 2 for +Z.
            for (int i = 0; i < 8; i++)
                mesh.Positions.Add(new Point3D((i & 1) == 0 ? -m_HalfSize : m_HalfSize, (i & 2) == 0 ? -m_HalfSize : m_HalfSize, (i & 4) == 0 ? -m_HalfSize : m_HalfSize));
            // Each face's four corners in turn around it, split into two triangles.
            int[] faces = { 0, 1, 3, 2, 4, 5, 7, 6, 0, 1, 5, 4, 2, 3, 7, 6, 0, 2, 6, 4, 1, 3, 7, 5 };
            for (int f = 0; f < faces.Length; f += 4)
            {
                mesh.TriangleIndices.Add(faces[f]); mesh.TriangleIndices.Add(faces[f + 1]); mesh.TriangleIndices.Add(faces[f + 2]);
                mesh.TriangleIndices.Add(faces[f]); mesh.TriangleIndices.Add(faces[f + 2]); mesh.TriangleIndices.Add(faces[f + 3]);
            }
            m_Model.Geometry = mesh;
            Content = m_Model;
        }

        /// <summary>
        /// Worn on both sides, so the box is hit from inside whichever way its faces are wound.
        /// </summary>
        public Material Material
        {
            get { return m_Model.Material; }
            set { m_Model.Material = value; m_Model.BackMaterial = value; }
        }
    }
}
