/*
 * Serves as the base for visuals backed by a single Primitive3D. It gives the primitive a coloured
 * diffuse material and a chain of scale, rotation and translation transforms that subclasses fill
 * in. It shows or hides the primitive by adding it to or removing it from the parent's children,
 * and subclasses supply the primitive through Get3DPrimitive.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using System.Timers;
using System.Windows.Threading;
using System.Xml.Linq;
using Primitive3DSurfaces;

namespace Workspace
{
    public abstract class WithPrimitive3D : Base3D
    {
        protected RotateTransform3D m_PreRot = new RotateTransform3D();
        protected ScaleTransform3D m_Scale = new ScaleTransform3D();
        protected RotateTransform3D m_Rot = new RotateTransform3D();
        protected RotateTransform3D m_PostRot = new RotateTransform3D();
        protected TranslateTransform3D m_Trans = new TranslateTransform3D();
        protected SolidColorBrush m_Brush;
        protected Color m_Colour = new Color();
        protected abstract Primitive3D Get3DPrimitive();
        /// <summary>
        /// Get3DPrimitive is called here, during base construction. Subclasses must therefore have
        /// their primitive ready before their own constructor body runs, and must return the same
        /// instance every time.
        /// </summary>
        protected WithPrimitive3D(ref ModelVisual3D v3d, string Name, string RGBColor, byte Transparency)
            : base(ref v3d, Name)
        {
            m_Parent = v3d;
            m_Name = Name;
            m_Colour = Color.FromRgb(255, 255, 255);
            string[] collist = RGBColor.Split(' ');
            // A colour string without exactly three space-separated parts leaves white. A part
            // that is not a whole number from 0 to 255 makes Convert.ToByte throw.
            if (collist.Length == 3)
                m_Colour = System.Windows.Media.Color.FromRgb(System.Convert.ToByte(collist[0].Trim()), System.Convert.ToByte(collist[1].Trim()), System.Convert.ToByte(collist[2].Trim()));
            Transform3DGroup Group = new Transform3DGroup();
            Get3DPrimitive().Transform = Group;
            m_Colour.A = Transparency;
            m_Brush = new SolidColorBrush(m_Colour);
            Get3DPrimitive().Material = new DiffuseMaterial(m_Brush);
            // Children apply in this order: a point is scaled, pre-rotated, translated, rotated,
            // then post-rotated, so m_Rot turns about its own centre after the translation.
            Group.Children.Add(m_Scale);
            Group.Children.Add(m_PreRot);
            Group.Children.Add(m_Trans);
            Group.Children.Add(m_Rot);
            Group.Children.Add(m_PostRot);
        }

        /// <summary>
        /// Only the translation offsets are read; the rotations and scale are ignored.
        /// </summary>
        public override Point3D GetPosition()
        {
            return new Point3D(m_Trans.OffsetX, m_Trans.OffsetY, m_Trans.OffsetZ);
        }

        public bool HitTest(ref GeometryModel3D geo)
        {
            return Get3DPrimitive().HitTest(ref geo);
        }

        public void Remove(ref ModelVisual3D v3d)
        {
            v3d.Children.Remove(Get3DPrimitive());
        }
        public void SetColour(byte r, byte g, byte b)
        {
            // Color.FromRgb gives an opaque colour, so this call drops the transparency set at
            // construction.
            m_Brush.SetValue(SolidColorBrush.ColorProperty, System.Windows.Media.Color.FromRgb(r, g, b));
        }

        public override void Show()
        {
            // The IndexOf check stops repeated Show calls from adding the primitive twice, and
            // Hide likewise does nothing when the primitive is already detached.
            if (m_Parent.Children.IndexOf(Get3DPrimitive()) < 0)
                m_Parent.Children.Add(Get3DPrimitive());
        }
        public override void Hide()
        {
            if (m_Parent.Children.IndexOf(Get3DPrimitive()) >= 0)
                m_Parent.Children.Remove(Get3DPrimitive());
        }
    }
}
