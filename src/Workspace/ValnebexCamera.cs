/*
 * Loads camera poses from an XML file beside a data file and shows each camera as an opaque
 * dark-red cone. LoadCameras locates the .xcp file and builds one camera per Camera element. Each
 * constructor reads position and orientation from its first KeyFrame into the translation and
 * rotation transforms inherited from WithPrimitive3D. GetBoundingBox then gathers the camera
 * positions into a min/max box.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Imaging;
using System.Windows.Media.Media3D;
using System.Windows.Shapes;
using System.Timers;
using System.Windows.Threading;
using System.IO;
using System.Xml;
using System.Xml.Linq;
using Primitive3DSurfaces;

namespace Workspace
{
    public class ValnebexCamera : WithPrimitive3D
    {
        /// <summary>
        /// The cone is created by a field initializer so it exists before the base constructor
        /// runs, because WithPrimitive3D's constructor calls Get3DPrimitive to attach the
        /// transforms and material.
        /// </summary>
        private Cone3D m_Cone = new Cone3D();
        /// <summary>
        /// Every camera is named CAMERA and coloured 200 0 0 with alpha 255. Only the first
        /// KeyFrame is used, and any failure is swallowed, leaving whichever transforms were
        /// already set.
        /// </summary>
        public ValnebexCamera(ref XElement xml, ref ModelVisual3D v3d)
            : base(ref v3d, "CAMERA", "200 0 0", 255)
        {
            try
            {
                IEnumerable<XElement> KeyFrames = xml.Descendants("KeyFrame");
                if (KeyFrames.Count() > 0)
                {
                    string pos = KeyFrames.First().Attribute("POSITION").Value;
                    string ori = KeyFrames.First().Attribute("ORIENTATION").Value;
                    string[] posl = pos.Split(' ');
                    string[] rotl = ori.Split(' ');
                    // Position is applied only when it has exactly three parts; otherwise the
                    // translation keeps its zero offsets and the camera sits at the origin.
                    if (posl.Length == 3)
                    {
                        m_Trans.OffsetX = Convert.ToDouble(posl[0], System.Globalization.NumberFormatInfo.InvariantInfo);
                        m_Trans.OffsetY = Convert.ToDouble(posl[1], System.Globalization.NumberFormatInfo.InvariantInfo);
                        m_Trans.OffsetZ = Convert.ToDouble(posl[2], System.Globalization.NumberFormatInfo.InvariantInfo);
                    }
                    if (rotl.Length == 4)
                    {
                        // The quaternion is stored as w x y z, scalar first; WPF takes it scalar last.
                        double w = Convert.ToDouble(rotl[0], System.Globalization.NumberFormatInfo.InvariantInfo);
                        double x = Convert.ToDouble(rotl[1], System.Globalization.NumberFormatInfo.InvariantInfo);
                        double y = Convert.ToDouble(rotl[2], System.Globalization.NumberFormatInfo.InvariantInfo);
                        double z = Convert.ToDouble(rotl[3], System.Globalization.NumberFormatInfo.InvariantInfo);
                        QuaternionRotation3D qr3d = new QuaternionRotation3D(new Quaternion(x, y, z, w));
                        // m_Rot follows m_Trans in the transform group, so it is centred on the
                        // camera position to turn the cone in place rather than swing it around
                        // the origin.
                        m_Rot.CenterX = m_Trans.OffsetX;
                        m_Rot.CenterY = m_Trans.OffsetY;
                        m_Rot.CenterZ = m_Trans.OffsetZ;
                        m_Rot.Rotation = qr3d;
                    }
                    // The cone is scaled by 200 on every axis, and only when at least one KeyFrame
                    // exists.
                    m_Scale.ScaleX = 200.0;
                    m_Scale.ScaleY = 200.0;
                    m_Scale.ScaleZ = 200.0;
                }
            }
            catch
            {
            }
        }
        protected override Primitive3D Get3DPrimitive()
        {
            return m_Cone;
        }
        public static ValnebexCamera[] LoadCameras(string C3DPath, ref ModelVisual3D ParentNode)
        {
            ValnebexCamera[] cameras = new ValnebexCamera[0];
            // The camera file shares the given path with its extension swapped, so take.c3d gives
            // take.xcp; a missing file yields an empty array, not null.
            string XCPPath = System.IO.Path.ChangeExtension(C3DPath, ".xcp");
            if (File.Exists(XCPPath))
            {
                XDocument xdoc;
                // DTDs are ignored and no XmlResolver is set, so no external DTD or entity is
                // fetched while loading.
                XmlReaderSettings settings = new XmlReaderSettings() { DtdProcessing = DtdProcessing.Ignore, XmlResolver = null };
                using (XmlReader reader = XmlReader.Create(XCPPath, settings))
                    xdoc = XDocument.Load(reader);
                // Descendants finds Camera elements at any depth below the root, in document
                // order.
                IEnumerable<XElement> CameraElements = xdoc.Root.Descendants("Camera");
                cameras = new ValnebexCamera[CameraElements.Count()];
                for (int i = 0; i < CameraElements.Count(); i++)
                {
                    XElement xe = CameraElements.ElementAt(i);
                    cameras[i] = new ValnebexCamera(ref xe, ref ParentNode);
                }
            }
            return cameras;
        }
        /// <summary>
        /// Slots 0 to 2 hold the minimum X, Y and Z, and slots 3 to 5 the maximum. Every call
        /// returns this same static array, so a later call overwrites values an earlier caller
        /// still holds.
        /// </summary>
        private static double[] BoundingBox = new double[6];
        public static double[] GetBoundingBox(ref ValnebexCamera[] cameras)
        {
            // Every bound starts at zero, so the box always contains the origin. Cameras at X = 5
            // and X = 8 give a minimum X of 0, and an empty array returns all zeros.
            for (int i = 0; i < 6; i++)
                BoundingBox[i] = 0.0;
            foreach (ValnebexCamera c in cameras)
            {
                if (c.m_Trans.OffsetX < BoundingBox[0])
                    BoundingBox[0] = c.m_Trans.OffsetX;
                if (c.m_Trans.OffsetY < BoundingBox[1])
                    BoundingBox[1] = c.m_Trans.OffsetY;
                if (c.m_Trans.OffsetZ < BoundingBox[2])
                    BoundingBox[2] = c.m_Trans.OffsetZ;
                if (c.m_Trans.OffsetX > BoundingBox[3])
                    BoundingBox[3] = c.m_Trans.OffsetX;
                if (c.m_Trans.OffsetY > BoundingBox[4])
                    BoundingBox[4] = c.m_Trans.OffsetY;
                if (c.m_Trans.OffsetZ > BoundingBox[5])
                    BoundingBox[5] = c.m_Trans.OffsetZ;
            }
            return BoundingBox;
        }
    }
}
