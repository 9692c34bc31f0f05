/*
 * Shows a recorded motion-capture trial in a 3D viewport, with a time slider, a graph panel
 * standing in the scene and 2D text labels drawn over it. LoadC3D must run before any frame is
 * shown: it fills the trajectories, subjects, cameras and frame range, and it sizes the floor,
 * walkway and walls from the camera bounds and the marker bounds. From then on the slider drives
 * SetTime, which gives every subject the marker positions for that frame and then moves the graph
 * plane, camera, light and labels to match. Mouse handlers orbit, pan and dolly the camera, or pan
 * and scale the graph when the press lands on it. They also hit-test to show hover labels and
 * raise LabelClicked. Graph traces and 3D value visuals come in through VisualizeGraph and
 * VisualizeValue, and NewFrame, LabelClicked and F5Pressed report user actions to the host.
 */
using System;
using System.IO;
using System.Windows;
using System.Windows.Media;
using System.Windows.Input;
using System.Windows.Data;
using System.Windows.Markup;
using System.Windows.Controls;
using System.Windows.Threading;
using System.Xml.Linq;
using System.Collections.Generic;
using System.Windows.Media.Media3D;
using Primitive3DSurfaces;
using GraphPage;
using C3DLibrary;
using System.Runtime.CompilerServices;
using System.Linq;


namespace Workspace
{
    /// <summary>
    /// Interaction logic for Workspace3D.xaml
    /// </summary>
    public partial class Workspace3D : System.Windows.Controls.UserControl
    {
        #region static
        /// <summary>
        /// The walkway lies in the z = 0 plane and the floor 100 units below it, so the two
        /// textured rectangles never share a depth.
        /// </summary>
        const double m_WalkwayZOffset = 0.0f;  // added the z-axis to prevents the clipping of subject on the scale
        const double m_FloorZOffset = -100.0f; // added the z-axis to prevents the clipping of subject on the scale
        /// <summary>
        /// The default floor is 10000 units square. Initialize puts the walls at plus and minus
        /// 5000, half this size, and they keep those places until LoadC3D resizes the scene from
        /// the trial's bounds.
        /// </summary>
        const double m_DefaultFloorSize = 10000.0f;
        const double m_DefaultWalkwaySize = 2000.0f;
        /// <summary>
        /// VisualizeGraph picks trace colours by series index: series 0 is red, series 1 green, and
        /// so on up to the sixth entry.
        /// </summary>
        private readonly Color[] m_Colours = { Colors.Red, Colors.Green, Colors.Blue, Colors.DarkRed, Colors.DarkGreen, Colors.DarkBlue };

        const double m_TextBlockMargin = 15;
        #endregion

        /// <summary>
        /// NewFrame is raised from the slider's value-changed handler, before that frame has been
        /// pushed to the subjects.
        /// </summary>
        public delegate void NewFrameHandler(object sender, int NewFrameNumber);
        public event NewFrameHandler NewFrame;

        public delegate void LabelClickedHandler(object sender, string LabelText);
        public event LabelClickedHandler LabelClicked;

        public delegate void F5PressedHandler(object sender);
        public event F5PressedHandler F5Pressed;

        /// <summary>
        /// m_ShowGraph is the target the raise/lower animation moves toward, and TickHandler reads
        /// it. m_bShowGraph is the checkbox preference, which VisualizeGraph and the checkbox
        /// handlers pass to ShowOrHideGraph.
        /// </summary>
        private bool m_ShowGraph = true;
        public bool m_bShowGraph = true;
        public int Counter = 0;
        public bool m_bMouseCaptured = false;
        public bool m_bGraphCaptured = false;
        public bool m_bMouseOverGraph = false;
        /// <summary>
        /// The graph's scale and along-axis offset change only by dragging on the graph in
        /// OnViewportMouseMove. Both feed SetGraphPosition.
        /// </summary>
        public double m_GraphScale = 1f;
        public double m_GraphOffset = 0f;

        /// <summary>
        /// Orbit state in radians, read by SetCameraPosition. Latitude starts at 10 degrees above
        /// the horizontal, and Distance starts at the default floor size.
        /// </summary>
        public double Longitude = 0f;
        public double Latitude = 10f * (2f * Math.PI) / 360f;
        public double Distance = m_DefaultFloorSize;
        public System.Windows.Point ButtonDownPos;
        /// <summary>
        /// FocalPoint is an offset the user moves by panning. SetCameraPosition adds it to the
        /// subjects' average X and Y, so the view keeps following the subjects.
        /// </summary>
        public Point3D FocalPoint = new Point3D(0f, 0f, 0f);

        private C3DLibrary.C3DTrajectory[] m_Trajectories;
        private List<Subject> m_Subjects = new List<Subject>();
        private List<TextBlock> m_LabelTextBlocks = new List<TextBlock>();
        private List<TextBlock> m_ValueTextBlocks = new List<TextBlock>();
        private DispatcherTimer m_Timer = new DispatcherTimer();
        private Forceplate[] m_Forceplates = new Forceplate[0];
        private ValnebexCamera[] m_Cameras = new ValnebexCamera[0];
        private TexturedRectangle m_Floor;
        private TexturedRectangle m_Walkway;

        private DispatcherTimer timer = new DispatcherTimer();
        private PointLight LightSource = new PointLight();
        private TexturedRectangle[] m_Walls = new TexturedRectangle[4];
        private C3DLibrary.C3DFile m_C3D = null;
        /// <summary>
        /// The marker bounding box is null until LoadC3D runs. SetGraphPosition returns early while
        /// it is null, which keeps the animation timer and the checkboxes harmless before a trial
        /// is loaded.
        /// </summary>
        C3DBoundingBox m_BB = null;
        /// <summary>
        /// m_CamBB has six entries, as LoadC3D uses them: indices 0, 1 and 2 are the minimum X, Y
        /// and Z, and 3, 4 and 5 are the maximum X, Y and Z.
        /// </summary>
        private double[] m_CamBB;
        private int m_FirstFrame;
        private int m_LastFrame;
        private int m_CurrentFrame;
        private GraphPage.GraphPage2D m_GraphPage;
        private GraphPage.GraphPage2D m_FullScreenGraphPage;
        private List<Base3D> m_VisualizedValues = new List<Base3D>();
        /// <summary>
        /// m_V3D holds the point light plus all subject, camera, value, pointer and text visuals.
        /// LoadSubject and LoadC3D clear its children.
        /// </summary>
        private ModelVisual3D m_V3D = new ModelVisual3D();

        private Cylinder m_Pointer;
        private TextRect m_Text;

        private Point3D m_HitPoint = new Point3D();
        private string m_HitText = "";

        /// <summary>
        /// m_HeightFraction is the progress of the graph animation, from 0 (flat) to 1 (fully
        /// raised). TickHandler steps it and SetGraphPosition turns it into a height.
        /// </summary>
        private double m_HeightFraction = 0.0f;

        DispatcherTimer m_AnimationTimer = new DispatcherTimer();

        public Workspace3D()
        {
            // The default constructor uses fixed image paths for the wall, floor and walkway
            // textures, and shows the time bar.
            Initialize("C:\\ProgramData\\Valnebex\\proCalc\\viconlogo.png", "C:\\ProgramData\\Valnebex\\proCalc\\WoodenFloor.png", "C:\\ProgramData\\Valnebex\\proCalc\\Asphalt.jpg", true);
        }

        public Workspace3D(string wallImagePath, string floorImagePath, string walkwayImagePath, bool bShowTimeBar)
        {
            Initialize(wallImagePath, floorImagePath, walkwayImagePath, bShowTimeBar);
        }

        private void Initialize(string wallImagePath, string floorImagePath, string walkwayImagePath, bool bShowTimeBar)
        {
            // InitializeComponent must run first, because every later step uses named XAML
            // elements such as MyViewport, TBSlider and MyGraph.
            InitializeComponent();
            // 100000 ticks is 10 ms, a playback interval used only until LoadC3D replaces it with
            // one taken from the trial's video rate.
            m_Timer.Interval = new TimeSpan(100000);
            m_Timer.Tick += new EventHandler(PlayTimebarHandler);
            if (!bShowTimeBar) TBSlider.Visibility = System.Windows.Visibility.Hidden;

            ModelVisual3D Root3D = new ModelVisual3D();
            MyViewport.Children.Add(Root3D);


            m_Floor = new TexturedRectangle("Floor", floorImagePath, ref Root3D);
            m_Walkway = new TexturedRectangle("Walkway", walkwayImagePath, ref Root3D);

            m_Walls[0] = new TexturedRectangle("Wall1", wallImagePath, ref Root3D);
            m_Walls[1] = new TexturedRectangle("Wall2", wallImagePath, ref Root3D);
            m_Walls[2] = new TexturedRectangle("Wall3", wallImagePath, ref Root3D);
            m_Walls[3] = new TexturedRectangle("Wall4", wallImagePath, ref Root3D);

            // Floor and walkway both face up (+Z) and are centred on the origin until a trial
            // supplies real bounds.
            m_Floor.SetPosition(m_DefaultFloorSize, m_DefaultFloorSize, new Point3D(0, 0, m_FloorZOffset), new Vector3D(0, 0, 1));
            m_Walkway.SetPosition(m_DefaultWalkwaySize, m_DefaultWalkwaySize, new Point3D(0, 0, m_WalkwayZOffset), new Vector3D(0, 0, 1));

            // Each wall stands 5000 units from the centre, at the edge of the default floor, with
            // its normal facing inward. Its centre Z is half its height (aspect ratio times
            // width), so the wall's bottom edge rests on z = 0.
            m_Walls[0].SetPosition(m_DefaultFloorSize, 0, new Point3D(0, 5000, m_Walls[0].m_AspectRatio * m_DefaultFloorSize / 2), new Vector3D(0, -1, 0));
            m_Walls[1].SetPosition(m_DefaultFloorSize, 0, new Point3D(0, -5000, m_Walls[1].m_AspectRatio * m_DefaultFloorSize / 2), new Vector3D(0, 1, 0));
            m_Walls[2].SetPosition(m_DefaultFloorSize, 0, new Point3D(5000, 0, m_Walls[2].m_AspectRatio * m_DefaultFloorSize / 2), new Vector3D(-1, 0, 0));
            m_Walls[3].SetPosition(m_DefaultFloorSize, 0, new Point3D(-5000, 0, m_Walls[3].m_AspectRatio * m_DefaultFloorSize / 2), new Vector3D(1, 0, 0));

            BigBox bigBox = new BigBox();
            // This box is given a fully transparent colour (alpha 0), so it does not show in the
            // rendered view.
            bigBox.Material = new DiffuseMaterial(new SolidColorBrush(Color.FromArgb(0, 0, 0, 0)));
            MyViewport.Children.Add(bigBox);

            m_GraphPage = new GraphPage.GraphPage2D();
            m_FullScreenGraphPage = new GraphPage.GraphPage2D();
            m_GraphPage.MaximizeButtonClicked += new GraphPage.GraphPage2D.MaximizeButtonClickedHandler(MaximizeButtonClicked);
            m_FullScreenGraphPage.MaximizeButtonClicked += new GraphPage.GraphPage2D.MaximizeButtonClickedHandler(MaximizeButtonClicked);
            m_GraphPage.ShowMaximizeButton();
            m_FullScreenGraphPage.ShowMaximizeButton();

            m_GraphPage.Background = new SolidColorBrush(Color.FromRgb(255, 255, 255));
            m_FullScreenGraphPage.Background = new SolidColorBrush(Color.FromRgb(255, 255, 255));
            MyGraph.Visual = m_GraphPage;
            MyGraphCanvas.Children.Add(m_FullScreenGraphPage);

            // The full-screen graph page follows the canvas's actual width and height, so it fills
            // the canvas whenever the canvas changes size.
            Binding myBinding;
            myBinding = new Binding("ActualWidth");
            myBinding.Source = MyGraphCanvas;
            m_FullScreenGraphPage.SetBinding(GraphPage.GraphPage2D.WidthProperty, myBinding);
            myBinding = new Binding("ActualHeight");
            myBinding.Source = MyGraphCanvas;
            m_FullScreenGraphPage.SetBinding(GraphPage.GraphPage2D.HeightProperty, myBinding);

            m_V3D.Content = LightSource;
            LightSource.Color = Color.FromRgb(255, 255, 255);
            LightSource.Position = new Point3D(0, 0, 0);
            MyViewport.Children.Add(m_V3D);
            // The pointer cylinder and text rectangle are yellow ("255 255 0") and are created
            // inside m_V3D.
            m_Pointer = new Cylinder("", "255 255 0", ref m_V3D, 2);
            m_Text = new TextRect("", "255 255 0", ref m_V3D);

            m_AnimationTimer.Tick += new EventHandler(TickHandler);
            // The step is 4 ms and each tick moves the fraction by 0.02, so a full raise or lower
            // takes 50 ticks.
            m_AnimationTimer.Interval = new TimeSpan(0, 0, 0, 0, 4);
            // Places the camera at its starting orbit. No labels exist yet, so the label steps
            // inside are skipped.
            SetCameraPosition();
        }

        /// <summary>
        /// Switches between the 3D viewport and the full-screen graph canvas, whichever is now
        /// visible. Either graph page's maximize button reaches this handler. Keyboard focus goes
        /// back to the time slider in both cases.
        /// </summary>
        private void MaximizeButtonClicked(object sender)
        {
            if (MyViewport.Visibility == System.Windows.Visibility.Visible)
            {
                MyViewport.Visibility = System.Windows.Visibility.Collapsed;
                MyGraphCanvas.Visibility = System.Windows.Visibility.Visible;
                TBSlider.Focus();
            }
            else
            {
                MyViewport.Visibility = System.Windows.Visibility.Visible; 
                MyGraphCanvas.Visibility = System.Windows.Visibility.Collapsed;
                TBSlider.Focus();
            }
        }

        /// <summary>
        /// Replaces all 3D content and subjects with one subject read from the given file, named
        /// after the file name. No trajectories or frame range are set up here.
        /// </summary>
        public void LoadSubject(ref string filepath)
        {
            m_V3D.Children.Clear();
            m_Subjects.Clear();
            m_Subjects.Add(new Subject(Path.GetFileName(filepath), filepath, ref m_V3D, true));
        }

        public void LoadC3D(ref C3DLibrary.C3DFile file)
        {
            m_V3D.Children.Clear();
            m_Subjects.Clear();
            m_C3D = file;

            TrialNameLabel.Text = file.FileName;

            // Camera models are read from the trial's file path into m_V3D, and their combined
            // bounds become the starting scene bounds.
            m_Cameras = ValnebexCamera.LoadCameras(m_C3D.FilePath, ref m_V3D);
            m_CamBB = ValnebexCamera.GetBoundingBox(ref m_Cameras);

            // If the camera bounds are empty or inverted on any axis, X and Y fall back to plus
            // and minus the default floor size. Z is left unchanged.
            if (m_CamBB[0] >= m_CamBB[3] || m_CamBB[1] >= m_CamBB[4] || m_CamBB[2] >= m_CamBB[5])
            {
                m_CamBB[0] = -m_DefaultFloorSize;
                m_CamBB[1] = -m_DefaultFloorSize;
                m_CamBB[3] =  m_DefaultFloorSize;
                m_CamBB[4] =  m_DefaultFloorSize;
            }

            // The forceplate array gets one slot per forceplate in the file. The slots are not
            // filled here.
            m_Forceplates = new Forceplate[m_C3D.ForceplateCount];

            for (int i = 0; i < m_C3D.SubjectCount; i++)
            {
                m_Subjects.Add(new Subject(m_C3D.GetSubject(i).Name, m_C3D.FilePath, ref m_V3D, false));
            }

            m_BB = new C3DBoundingBox();
            // The range starts inverted (first = EndFrame, last = StartFrame) so that the min/max
            // passes below pull it out to the frames the trajectories actually cover.
            m_FirstFrame = m_C3D.EndFrame;
            m_LastFrame = m_C3D.StartFrame;
            m_Trajectories = new C3DLibrary.C3DTrajectory[m_C3D.TrajectoryCount];

            for (int i = 0; i < m_C3D.TrajectoryCount; i++)
            {
                m_Trajectories[i] = m_C3D.GetTrajectory(i);
                for (int j = 0; j < m_Subjects.Count; j++)
                {
                    for (int k = 0; k < m_Subjects[j].m_MarkerList.Count; k++)
                    {
                        // Only trajectories whose name matches a marker of some subject widen the
                        // marker bounding box. A trajectory that matches markers in two subjects
                        // widens it twice, which leaves the box the same.
                        if (m_Trajectories[i].Name == m_Subjects[j].m_MarkerList[k].ToString())
                        {
                            m_Trajectories[i].ExpandBoundingBox(ref m_BB);
                        }
                    }
                }
                int fvf = m_Trajectories[i].FirstValidFrame;
                int lvf = m_Trajectories[i].LastValidFrame;
                // Only positive first-valid frames can lower m_FirstFrame. The last frame only
                // grows.
                if (fvf > 0 && fvf < m_FirstFrame) m_FirstFrame = fvf;
                if (lvf > m_LastFrame) m_LastFrame = lvf;

            }
            // Keeps at least 1000 units between the marker bounds and the scene edge on X and Y.
            // For example, a marker max X of 9500 against a camera max of 10000 moves the edge out
            // to 10500.
            if (m_BB.MaxPoint.X > m_CamBB[3] - 1000) m_CamBB[3] = m_BB.MaxPoint.X + 1000;
            if (m_BB.MinPoint.X < m_CamBB[0] + 1000) m_CamBB[0] = m_BB.MinPoint.X - 1000;
            if (m_BB.MaxPoint.Y > m_CamBB[4] - 1000) m_CamBB[4] = m_BB.MaxPoint.Y + 1000;
            if (m_BB.MinPoint.Y < m_CamBB[1] + 1000) m_CamBB[1] = m_BB.MinPoint.Y - 1000;

            // The floor covers the whole scene rectangle and is centred on it.
            m_Floor.SetPosition(m_CamBB[3] - m_CamBB[0], m_CamBB[4] - m_CamBB[1],
                                 new Point3D((m_CamBB[0] + m_CamBB[3]) / 2, (m_CamBB[1] + m_CamBB[4]) / 2, m_FloorZOffset),
                                 new Vector3D(0, 0, 1));
            // The walkway covers exactly the markers' X/Y extent, at walkway height.
            m_Walkway.SetPosition(m_BB.MaxPoint.X - m_BB.MinPoint.X, m_BB.MaxPoint.Y - m_BB.MinPoint.Y,
                                  new Point3D((m_BB.MinPoint.X + m_BB.MaxPoint.X) / 2, (m_BB.MinPoint.Y + m_BB.MaxPoint.Y) / 2, m_WalkwayZOffset),
                                  new Vector3D(0, 0, 1));

            // Each wall's height is its width times its texture aspect ratio, and its centre Z is
            // half that height. Walls 0 and 1 stand at max and min Y, walls 2 and 3 at max and min
            // X, all facing inward.
            m_Walls[0].SetPosition(m_CamBB[3] - m_CamBB[0], (m_CamBB[3] - m_CamBB[0]) * m_Walls[0].m_AspectRatio, new Point3D((m_CamBB[0] + m_CamBB[3]) / 2, m_CamBB[4], (m_CamBB[3] - m_CamBB[0]) * m_Walls[0].m_AspectRatio / 2), new Vector3D(0, -1, 0));
            m_Walls[1].SetPosition(m_CamBB[3] - m_CamBB[0], (m_CamBB[3] - m_CamBB[0]) * m_Walls[1].m_AspectRatio, new Point3D((m_CamBB[0] + m_CamBB[3]) / 2, m_CamBB[1], (m_CamBB[3] - m_CamBB[0]) * m_Walls[1].m_AspectRatio / 2), new Vector3D(0, 1, 0));
            m_Walls[2].SetPosition(m_CamBB[4] - m_CamBB[1], (m_CamBB[4] - m_CamBB[1]) * m_Walls[2].m_AspectRatio, new Point3D(m_CamBB[3], (m_CamBB[1] + m_CamBB[4]) / 2, (m_CamBB[4] - m_CamBB[1]) * m_Walls[2].m_AspectRatio / 2), new Vector3D(-1, 0, 0));
            m_Walls[3].SetPosition(m_CamBB[4] - m_CamBB[1], (m_CamBB[4] - m_CamBB[1]) * m_Walls[3].m_AspectRatio, new Point3D(m_CamBB[0], (m_CamBB[1] + m_CamBB[4]) / 2, (m_CamBB[4] - m_CamBB[1]) * m_Walls[3].m_AspectRatio / 2), new Vector3D(1, 0, 0));

            // The marker bounds are now set, so the graph plane can be placed.
            SetGraphPosition();
            TBSlider.Minimum = m_FirstFrame;
            TBSlider.Maximum = m_LastFrame;
            int inc = 1;
            int mulInc = 5;

            // Make sure there are no more than 20 marks in the tick bar
            while (inc * 20 < m_LastFrame - m_FirstFrame + 1)
            {
                // The step multiplies alternately by 5 and 2 (1, 5, 10, 50, 100, 500…). For frames
                // 1 to 300 the loop goes 1, 5, 10, 50 and stops because 50 × 20 ≥ 300.
                inc *= mulInc;
                if (mulInc == 5) mulInc = 2; else mulInc = 5;
            }

            TBSlider.Ticks.Clear();
            // Ticks are multiples of inc, below the last frame and above the first. With the
            // example above, frames 1 to 300 get ticks at 50, 100, 150, 200 and 250.
            for (int t = 0; t < m_LastFrame; t += inc)
            {
                if (t > m_FirstFrame)
                    TBSlider.Ticks.Add(t);
            }

            // Passing true clears all events before the file's events are added. ClearExtraEvents
            // passes false.
            MyTickBar.ClearEvents(true);
            MyTickBar.s_VideoFrameRate = file.VideoRate;
            // One playback step per video frame. For example, 100 Hz gives 10,000,000 / 100 =
            // 100000 ticks, which is 10 ms.
            m_Timer.Interval = new TimeSpan((Int64)(TimeSpan.TicksPerSecond / MyTickBar.s_VideoFrameRate));
            for (int j = 0; j < file.EventCount; j++)
                MyTickBar.AddEvent(j, ref file);

            // Frame data is pushed directly, because the slider's value may not change and so
            // might not raise its handler.
            SetTime(m_FirstFrame);
        }

        /// <summary>
        /// Clears events with false, the other mode from the full clear LoadC3D uses.
        /// </summary>
        public void ClearExtraEvents()
        {
            MyTickBar.ClearEvents(false);
        }

        public void AddEvent(float t, C3DLibrary.EC3DValnebexEventTypes type)
        {
            MyTickBar.AddEvent(t, type);
        }

        /// <summary>
        /// Only sets the target and starts the timer. TickHandler then moves the graph one step per
        /// tick until it is fully raised or flat.
        /// </summary>
        public void ShowOrHideGraph(bool bShow)
        {
            m_ShowGraph = bShow;
            m_AnimationTimer.Start();
        }

        private void TickHandler(object sender, EventArgs e)
        {
            // Moves the fraction by 0.02 toward the target and clamps it to 0..1. The timer stops
            // as soon as either end is reached.
            m_HeightFraction = m_ShowGraph ? m_HeightFraction + 0.02 : m_HeightFraction - 0.02;
            if (m_HeightFraction <= 0.0f)
            {
                m_HeightFraction = 0.0f;
                m_AnimationTimer.Stop();
            }
            else if (m_HeightFraction >= 1.0f)
            {
                m_HeightFraction = 1.0f;
                m_AnimationTimer.Stop();

            }
            SetGraphPosition();
        }

        /// <summary>
        /// Returns the mean of every subject's average position, X, Y and Z. It returns all zeros
        /// when there are no subjects.
        /// </summary>
        private double[] GetSubjectsAvgPos()
        {
            double[] SubjectsAvgPos = new double[3] { 0.0, 0.0, 0.0 };
            for (int i = 0; i < m_Subjects.Count; i++)
            {
                SubjectsAvgPos[0] += m_Subjects[i].m_AvgPos[0];
                SubjectsAvgPos[1] += m_Subjects[i].m_AvgPos[1];
                SubjectsAvgPos[2] += m_Subjects[i].m_AvgPos[2];
            }

            if (m_Subjects.Count() > 0)
            {
                SubjectsAvgPos[0] /= m_Subjects.Count();
                SubjectsAvgPos[1] /= m_Subjects.Count();
                SubjectsAvgPos[2] /= m_Subjects.Count();
            }
            return SubjectsAvgPos;

        }

        public void SetGraphPosition()
        {
            if (m_BB == null) return;
            // Eases the height with a sine curve so it moves slowly at both ends: fraction 0 gives
            // 0, 0.25 gives about 0.146, 0.5 gives 0.5, and 1 gives 1.
            double height = (1+Math.Sin((m_HeightFraction - 0.5) * Math.PI)) / 2;

            Point3D p1;
            Point3D p2;
            Point3D p3;
            Point3D p4;

            // The graph is as wide as the markers' vertical (Z) extent times the user scale. Its
            // height is that width times the eased height.
            double graphwidth = (m_BB.MaxPoint.Z - m_BB.MinPoint.Z) * m_GraphScale;

            // Get absolute position for graph based on SubjectsAvgPos
            double[] SubjectsAvgPos = GetSubjectsAvgPos();
            double xpos = SubjectsAvgPos[0];
            double ypos = SubjectsAvgPos[1];            
            Vector3D camDir = (Vector3D) MyViewport.Camera.GetValue(PerspectiveCamera.LookDirectionProperty);
            // The graph stands in a vertical plane along the longer horizontal side of the marker
            // box. It goes on the box face the camera looks toward, starting at the subjects'
            // average position shifted by the user offset.
            if (m_BB.MaxPoint.X - m_BB.MinPoint.X  >  m_BB.MaxPoint.Y - m_BB.MinPoint.Y)
            {
                // X-axis Graph Plane

                if (camDir.Y > 0)
                {
                    // Camera-Looking at +Y
                    xpos -= m_GraphOffset;
                    p1 = new Point3D(xpos - graphwidth, m_BB.MaxPoint.Y, graphwidth * height);
                    p2 = new Point3D(xpos - graphwidth, m_BB.MaxPoint.Y,0);
                    p3 = new Point3D(xpos, m_BB.MaxPoint.Y, 0);
                    p4 = new Point3D(xpos, m_BB.MaxPoint.Y, graphwidth * height);
                }
                else
                {
                    // Camera-Looking at -Y
                    xpos += m_GraphOffset;
                    p1 = new Point3D(xpos + graphwidth, m_BB.MinPoint.Y, graphwidth * height);
                    p2 = new Point3D(xpos + graphwidth, m_BB.MinPoint.Y, 0);
                    p3 = new Point3D(xpos, m_BB.MinPoint.Y, 0);
                    p4 = new Point3D(xpos, m_BB.MinPoint.Y, graphwidth * height);
                }
            }
            else
            {
                // Y-axis Graph Plane

                if (camDir.X > 0)
                {
                    // Camera-Looking at +X
                    ypos -= m_GraphOffset;
                    p1 = new Point3D(m_BB.MaxPoint.X, ypos, graphwidth * height);
                    p2 = new Point3D(m_BB.MaxPoint.X, ypos,0);
                    p3 = new Point3D(m_BB.MaxPoint.X, ypos - graphwidth, 0);
                    p4 = new Point3D(m_BB.MaxPoint.X, ypos - graphwidth, graphwidth * height);
                }
                else
                {
                    // Camera-Looking at -X
                    ypos += m_GraphOffset;
                    p1 = new Point3D(m_BB.MinPoint.X, ypos, graphwidth * height);
                    p2 = new Point3D(m_BB.MinPoint.X, ypos,0);
                    p3 = new Point3D(m_BB.MinPoint.X, ypos + graphwidth, 0);
                    p4 = new Point3D(m_BB.MinPoint.X, ypos + graphwidth, graphwidth * height);
                }
            }

            // Replaces the four corner positions of the graph mesh in place, in the order p1 to
            // p4.
            MeshGeometry3D mg = (MeshGeometry3D)MyGraph.Geometry;
            mg.Positions.Clear();
            mg.Positions.Add(p1);
            mg.Positions.Add(p2);
            mg.Positions.Add(p3);
            mg.Positions.Add(p4);

        }

        /// <summary>
        /// Places the camera on a sphere around the target. For example, Longitude 0, Latitude 10°
        /// and Distance 10000 give a look direction of (0, −9848, −1736), so the camera sits 9848
        /// units along +Y and 1736 units above the target, looking back at it.
        /// </summary>
        public void SetCameraPosition()
        {
            Camera cam = MyViewport.Camera;
            System.Windows.Media.Media3D.Point3D newPos = new Point3D();
            System.Windows.Media.Media3D.Vector3D newDir = new Vector3D();

            newDir.X = -Distance * Math.Sin(Longitude) * Math.Cos(Latitude);
            newDir.Y = -Distance * Math.Cos(Longitude) * Math.Cos(Latitude);
            newDir.Z = -Distance * Math.Sin(Latitude);

            double[] SubjectsAvgPos = GetSubjectsAvgPos();
            newPos.X = FocalPoint.X + SubjectsAvgPos[0] - newDir.X;
            newPos.Y = FocalPoint.Y + SubjectsAvgPos[1] - newDir.Y;
            // Only X and Y follow the subjects. The height comes from FocalPoint alone.
            newPos.Z = FocalPoint.Z                     - newDir.Z;

            cam.SetValue(PerspectiveCamera.PositionProperty, newPos);
            cam.SetValue(PerspectiveCamera.LookDirectionProperty, newDir);

            // The point light moves with the camera, so the scene is always lit from the viewer's
            // side.
            LightSource.SetValue(PointLight.PositionProperty, newPos);

            // Screen positions depend on the camera, so any label or value blocks that exist are
            // placed again after every camera move.
            if (m_LabelTextBlocks.Count() > 0)
                SetMarkerLabelPositions();

            if(m_ValueTextBlocks.Count() > 0)
                SetValueTextblockPosition();
        }

        /// <summary>
        /// Set Marker Label's Cavas Position
        /// </summary>
        private void SetMarkerLabelPositions()
        {
            // Finds or creates one text block per marker and centres it on the marker's projected
            // screen point. Blocks are matched by text, so markers sharing a name share one block.
            // Occluded markers have their block collapsed rather than removed.
            foreach (Subject sub in m_Subjects)
            {
                foreach (Marker marker in sub.m_MarkerList)
                {
                    Point point = VertexToScreenPt(marker.GetPosition());

                    TextBlock textBlock = m_LabelTextBlocks.Find(item => item.Text == marker.ToString());
                    
                    if (textBlock == null)
                    {
                        // New blocks are copies of the Label2D template, made by a XAML save and
                        // parse, so they take its style. Each new block reports clicks through
                        // tb_MouseDown.
                        textBlock = (TextBlock)XamlReader.Parse(XamlWriter.Save(Label2D));
                        m_LabelTextBlocks.Add(textBlock);
                        LabelCanvas.Children.Add(textBlock);
                        textBlock.Text = marker.ToString();
                        textBlock.MouseDown += new System.Windows.Input.MouseButtonEventHandler(tb_MouseDown);
                    }

                    if (marker.m_bOccluded)
                        textBlock.Visibility = System.Windows.Visibility.Collapsed;
                    else
                        textBlock.Visibility = System.Windows.Visibility.Visible;
                    
                    // Measure TextBlock minimum width
                    textBlock.Measure(new System.Windows.Size(1000, 1000));
                    // Measuring first gives DesiredSize, so the block's centre, not its top-left
                    // corner, sits on the projected point.
                    Canvas.SetLeft(textBlock, (point.X- (textBlock.DesiredSize.Width / 2)));
                    Canvas.SetTop(textBlock, point.Y - textBlock.DesiredSize.Height/2);
                }
            }
        }

        /// <summary>
        /// Set Visualized Value Text Block's Canvas Position
        /// </summary>
        private void SetValueTextblockPosition()
        {
            // Only an explicit unchecked state skips this step. An indeterminate (null) checkbox
            // still shows values.
            if (ShowValuesCheckBox.IsChecked == false)
                return;

            // All value blocks are removed and rebuilt each call. Because of that, the Find below
            // only matches when two visuals share the same text, and such visuals get a single
            // block.
            ClearValueTextblockPositions();

            foreach (Base3D vv in m_VisualizedValues)
            {
                if (!string.IsNullOrEmpty(vv.ToString()))
                {
                    TextBlock textBlock = m_ValueTextBlocks.Find(item => item.Text == vv.ToString());
                    if(textBlock == null)
                    {
                        Point point = VertexToScreenPt(vv.GetPosition());
                        textBlock = (TextBlock)XamlReader.Parse(XamlWriter.Save(Value2D));
                        m_ValueTextBlocks.Add(textBlock);
                        LabelCanvas.Children.Add(textBlock);
                        textBlock.Text = vv.ToString();
                        textBlock.MouseDown += new System.Windows.Input.MouseButtonEventHandler(tb_MouseDown);
                        textBlock.Visibility = System.Windows.Visibility.Visible;

                        // Measure TextBlock minimum width
                        textBlock.Measure(new System.Windows.Size(1000, 1000));
                        Canvas.SetLeft(textBlock, point.X - (textBlock.DesiredSize.Width / 2));
                        Canvas.SetTop(textBlock, point.Y - textBlock.DesiredSize.Height / 2);
                    }
                }
            }
        }

        void tb_MouseDown(object sender, MouseButtonEventArgs e)
        {
            // Passes the clicked label's text to LabelClicked.
            LabelClicked(this, ((TextBlock)sender).Text);
        }

        /// <summary>
        /// Removes every marker label from the canvas and forgets it, so the next
        /// SetMarkerLabelPositions creates them again.
        /// </summary>
        private void ClearMarkerLabelPositions()
        {
            foreach (TextBlock tb in m_LabelTextBlocks)
            {
                LabelCanvas.Children.Remove(tb);
            }
            m_LabelTextBlocks.Clear();
        }

        private void ClearValueTextblockPositions()
        {
            foreach (TextBlock tb in m_ValueTextBlocks)
            {
                LabelCanvas.Children.Remove(tb);
            }
            m_ValueTextBlocks.Clear();
        }

        // Hotkeys
        protected override void OnPreviewKeyDown(KeyEventArgs e)
        {
            // Keys are handled in the preview phase, so they work whatever child control has
            // focus. Marking them handled stops the focused control from reacting too.
            switch (e.Key)
            {
                case Key.Space:
                    {
                        e.Handled = true;
                        if (Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl))
                        {
                            this.ShowLabelsCheckBox.IsChecked = !this.ShowLabelsCheckBox.IsChecked;
                        }
                        else
                        {
                            // Space alone starts or stops playback. Ctrl+Space toggles the marker
                            // labels checkbox.
                            if (m_Timer.IsEnabled) m_Timer.Stop(); else m_Timer.Start();
                        }
                        break;
                    }
                case Key.Left:
                    {
                        // The arrow keys step one frame within the slider range. The value change
                        // then runs SetTime through the slider handler.
                        if (TBSlider.Value > TBSlider.Minimum) TBSlider.Value -= 1;
                        e.Handled = true;
                        break;
                    }
                case Key.Right:
                    {
                        if (TBSlider.Value < TBSlider.Maximum) TBSlider.Value += 1;
                        e.Handled = true;
                        break;
                    }
                   
            }

            // F5 is passed to the host without being marked handled, and then goes on to the base
            // handling.
            if (e.Key == Key.F5)
            {
                F5Pressed(this);
            }

            base.OnPreviewKeyDown(e);
        }

        private void PlayTimebarHandler(object sender, EventArgs e)
        {
            // Playback wraps after the last frame. The slider clamps a value below its Minimum up
            // to that Minimum, so playback restarts at the first frame.
            if (TBSlider.Value + 1 > TBSlider.Maximum)
                TBSlider.Value = 0;
            else
                TBSlider.Value += 1;
        }

        public void OnViewportMouseUp(object sender, MouseEventArgs args)
        {
            // Releasing any button ends both a camera drag and a graph drag.
            Mouse.Capture(null);
            m_bMouseCaptured = false;
            m_bGraphCaptured = false;
        }


        /// <summary>
        /// Builds the look-at view matrix in WPF's row-vector layout: the camera's right, up and
        /// back axes form the columns, and the bottom row holds the negated position projected on
        /// each axis.
        /// </summary>
        private static Matrix3D GetViewMatrix(PerspectiveCamera camera)
        {
            // in WPF : "When a perspective camera is used, it is always assumed to be looking
            //   down the negative z-axis, with the positive x-axis to the right,
            //   and the positive y-axis up."
            // reference : http://msdn.microsoft.com/en-us/library/aa970068.aspx

            // reverse camera lookDirection vector
            Vector3D zaxis = (-camera.LookDirection);
            zaxis.Normalize();

            // cross-product to get right vector
            Vector3D xaxis = Vector3D.CrossProduct(camera.UpDirection, zaxis);
            xaxis.Normalize();

            // cross-product to get up vector
            Vector3D yaxis = Vector3D.CrossProduct(zaxis, xaxis);

            // compute the translation of the viewport
            Vector3D position = (Vector3D)camera.Position;
            // The translation moves the camera position to the origin of the camera's own axes.
            double ptx = -Vector3D.DotProduct(xaxis, position);
            double pty = -Vector3D.DotProduct(yaxis, position);
            double ptz = -Vector3D.DotProduct(zaxis, position);

            // construct view matrix
            return new Matrix3D(
                xaxis.X, yaxis.X, zaxis.X, 0,
                xaxis.Y, yaxis.Y, zaxis.Y, 0,
                xaxis.Z, yaxis.Z, zaxis.Z, 0,
                ptx, pty, ptz, 1);
        }

        public System.Windows.Point VertexToScreenPt(Point3D point)
        {
            PerspectiveCamera camera = MyViewport.Camera as PerspectiveCamera;
            point = GetViewMatrix(camera).Transform(point);

            // FieldOfView is the full horizontal angle in degrees. Multiplying by π/360 gives half
            // of it in radians.
            double halffov = Math.PI * camera.FieldOfView / 360.0;
            double z_near = camera.NearPlaneDistance;
            double z_far = camera.FarPlaneDistance;
            double w = 1.0 / Math.Tan(halffov);
            double h = 1.0 / Math.Tan(halffov);
            // Q is the depth term of a right-handed perspective projection. It tends to −1 as the
            // far plane goes to infinity, so that case is set directly.
            double Q = (z_far == double.PositiveInfinity) ? -1 : z_far / (z_near - z_far);

            Matrix3D projectionMatrix = new Matrix3D(
                w, 0, 0, 0,
                0, h, 0, 0,
                0, 0, Q, -1.0,
                0, 0, Q * z_near, 0);

            point = projectionMatrix.Transform(point);
            double width = MyViewport.ActualWidth;
            double height = MyViewport.ActualHeight;
            // Takes projected X and Y as offsets from the viewport centre, scaled to pixels. Y is
            // negated because screen Y grows downward.
            return new System.Windows.Point(width / 2.0 + point.X * width / 2.0, height / 2.0 - point.Y * width / 2.0);

        }

        /// <summary>
        /// Hit-test callback: it clears the over-graph flag, then stops at the first hit on the
        /// graph mesh or on a subject primitive with non-empty text, storing that primitive's
        /// position and text. Other hits let the walk continue.
        /// </summary>
        public HitTestResultBehavior HTResult(System.Windows.Media.HitTestResult rawResult)
        {
            // Retrieve the results of the hit test.
            RayHitTestResult rayResult = rawResult as RayHitTestResult;
            m_bMouseOverGraph = false;

            if (rayResult != null)
            {
                if (rayResult is RayMeshGeometry3DHitTestResult)
                {
                    RayMeshGeometry3DHitTestResult rayMeshResult = rayResult as RayMeshGeometry3DHitTestResult;
                    GeometryModel3D hit = rayMeshResult.ModelHit as GeometryModel3D;
                    // A hit on the graph mesh takes priority and ends the walk with only
                    // m_bMouseOverGraph set.
                    if (hit.Geometry == MyGraph.Geometry)
                    {
                        m_bMouseOverGraph = true;
                        return HitTestResultBehavior.Stop;
                    }
                    else
                    {
                        if (hit != null)
                        {
                            for (int i = 0; i < m_Subjects.Count(); i++)
                            {
                                // Each subject is asked to map the hit geometry back to one of its
                                // primitives. The first subject that returns a labelled primitive
                                // wins.
                                Base3D prim = m_Subjects[i].GetPrimitiveFromGeo(ref hit);
                                if (prim != null)
                                {
                                    string hitText = prim.ToString();
                                    if (!string.IsNullOrEmpty(hitText))
                                    {
                                        m_HitPoint = prim.GetPosition();
                                        m_HitText = prim.ToString();
                                        return HitTestResultBehavior.Stop;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            return HitTestResultBehavior.Continue;
        }

        /// <summary>
        /// m_HitText is not reset before this test. A left press raises LabelClicked with whatever
        /// text the hit test stores or an earlier hover test left.
        /// </summary>
        public void OnViewportMouseDown(object sender, MouseEventArgs args)
        {
            MyViewport.Focus();
            System.Windows.Point p = args.GetPosition(MyViewport);
            PointHitTestParameters hitParams = new PointHitTestParameters(p);
            VisualTreeHelper.HitTest(MyViewport, null, HTResult, hitParams);
            if (!string.IsNullOrEmpty(m_HitText) && args.LeftButton == MouseButtonState.Pressed)
            {
                LabelClicked(this, m_HitText);
            }

            // A press on the graph starts a graph drag; any other press starts a camera drag. Both
            // capture the mouse so dragging continues outside the viewport.
            if (m_bMouseOverGraph)
            {
                m_bGraphCaptured = Mouse.Capture(MyViewport);
            }
            else
            {
                m_bMouseCaptured = Mouse.Capture(MyViewport);
            }
            // The press point is the reference that each move compares against, and each move
            // updates it.
            ButtonDownPos = Mouse.GetPosition(MyViewport);
        }


        public void OnViewportMouseMove(object sender, MouseEventArgs args)
        {

            Camera cam = MyViewport.Camera;
            System.Windows.Media.Media3D.Vector3D LookDirection = (System.Windows.Media.Media3D.Vector3D)cam.GetValue(PerspectiveCamera.LookDirectionProperty);
            System.Windows.Media.Media3D.Vector3D UpDirection = (System.Windows.Media.Media3D.Vector3D)cam.GetValue(PerspectiveCamera.UpDirectionProperty);
            // Graph drag: the left button alone pans and the right button alone scales. Both
            // buttons together do nothing here.
            if (m_bGraphCaptured)
            {
                if (args.LeftButton == MouseButtonState.Pressed && args.RightButton == MouseButtonState.Released)
                {
                    // Panning the graph
                    System.Windows.Point NewPos = Mouse.GetPosition(MyViewport);
                    // Pans 10 units along the graph axis per pixel of horizontal mouse movement.
                    m_GraphOffset += 10f * (NewPos.X - ButtonDownPos.X);
                    ButtonDownPos = NewPos;
                    SetGraphPosition();
                }
                else if (args.LeftButton == MouseButtonState.Released && args.RightButton == MouseButtonState.Pressed)
                {
                    // Zooming the graph
                    System.Windows.Point NewPos = Mouse.GetPosition(MyViewport);
                    // Each pixel of downward movement shrinks the scale by 1%; upward movement
                    // grows it. For example, 10 pixels down multiplies the scale by 0.9. It never
                    // goes below 0.1.
                    m_GraphScale *= 1 - 0.01 * (NewPos.Y - ButtonDownPos.Y);
                    if (m_GraphScale < 0.1) m_GraphScale = 0.1;
                    ButtonDownPos = NewPos;
                    SetGraphPosition();

                }
            }
            else if (m_bMouseCaptured)
            {
                System.Windows.Point NewPos = Mouse.GetPosition(MyViewport);

                // Both buttons pan the focal point 10 units per pixel along the camera's right and
                // up vectors. The right vector comes from look × up, and the true up from right ×
                // look.
                if (args.LeftButton == MouseButtonState.Pressed && args.RightButton == MouseButtonState.Pressed)
                {
                    /// Translate: We move the position of the camera by shifting both it and the focal point
                    /// Get the camera right vector:
                    UpDirection = System.Windows.Media.Media3D.Vector3D.CrossProduct(LookDirection, UpDirection);
                    UpDirection.Normalize();
                    FocalPoint -= 10 * UpDirection * (NewPos.X - ButtonDownPos.X);

                    /// Get the camera up vector
                    UpDirection = System.Windows.Media.Media3D.Vector3D.CrossProduct(UpDirection, LookDirection);
                    UpDirection.Normalize();
                    FocalPoint += 10 * UpDirection * (NewPos.Y - ButtonDownPos.Y);
                }
                else if (args.LeftButton == MouseButtonState.Pressed)
                {
                    /// Rotate: Changes the azimuth (bearing) and elevation angle of the camera
                    /// Get viewport dimensions
                    double height = (double)MyViewport.GetValue(Viewport3D.ActualHeightProperty);
                    double width = (double)MyViewport.GetValue(Viewport3D.ActualWidthProperty);

                    /// Recalculate base vectors
                    Longitude += 2 * Math.PI * (NewPos.X - ButtonDownPos.X) / width;
                    // A drag the full viewport width turns the camera a full circle. A drag the
                    // full height tilts it by π.
                    Latitude -= Math.PI * (ButtonDownPos.Y - NewPos.Y) / height;

                    /// Keep them in proper ranges
                    while (Longitude > 2 * Math.PI) Longitude -= 2 * Math.PI;
                    while (Longitude < 0) Longitude += 2 * Math.PI;

                    /// Keep elevation just short of straight up or down
                    if (Latitude > Math.PI / 2.01) Latitude = Math.PI / 2.01;
                    // Latitude is clamped to ±π/2.01, about 89.55°, so the look direction never
                    // becomes parallel to the up direction.
                    if (Latitude < -Math.PI / 2.01) Latitude = -Math.PI / 2.01;
                }
                else if (args.RightButton == MouseButtonState.Pressed)
                {
                    /// dolly 
                    Distance *= 1.0 + (NewPos.Y - ButtonDownPos.Y) / 200;
                }

                // The right button alone dollies: Distance is multiplied by 1 + dy/200, so 20
                // pixels down gives ×1.1. Every camera drag ends here, and the reference point
                // then moves to the current mouse position.
                SetCameraPosition();
                ButtonDownPos = NewPos;
            }
            else
            {
                // With no button held, each move runs a fresh hit test for hovering.
                System.Windows.Point pos = args.GetPosition(MyViewport);

                PointHitTestParameters hitParams = new PointHitTestParameters(pos);
                m_HitText = "";
                VisualTreeHelper.HitTest(MyViewport, null, HTResult, hitParams);

                // The hover label is used only while no persistent marker labels are shown. It
                // sits 15 pixels to the right of the hit point, or to its left if it would run
                // past the canvas edge, and it is centred vertically on the point.
                if (!string.IsNullOrEmpty(m_HitText) && m_LabelTextBlocks.Count() == 0)
                {
                    System.Windows.Point p = VertexToScreenPt(m_HitPoint);
                    Label2D.Text = m_HitText;
                    // Shown before it is measured, since a collapsed element measures 0 by 0.
                    Label2D.Visibility = System.Windows.Visibility.Visible;
                    // Measure TextBlock minimum width
                    Label2D.Measure(new System.Windows.Size(1000, 1000));
                    if (p.X + m_TextBlockMargin + Label2D.DesiredSize.Width < LabelCanvas.ActualWidth)
                        Canvas.SetLeft(Label2D, p.X + m_TextBlockMargin);
                    else
                        Canvas.SetLeft(Label2D, p.X - Label2D.DesiredSize.Width - m_TextBlockMargin);
                    Canvas.SetTop(Label2D, p.Y - Label2D.DesiredSize.Height / 2);
                }
                else
                {
                    Label2D.Visibility = System.Windows.Visibility.Collapsed;
                }
            }
        }

        /// <summary>
        /// Requires LoadC3D to have run, because it reads m_Trajectories.
        /// </summary>
        private void SetTime(int FrameNumber)
        {
            m_CurrentFrame = FrameNumber;
            // New Frame Available
            for (int i = 0; i < m_Subjects.Count; i++)
            {
                // Every subject receives the names and positions of all trajectories for this
                // frame, not only its own markers.
                string[] labels = new string[m_Trajectories.Length];
                C3DType[] inPos = new C3DType[m_Trajectories.Length];
                for (int k = 0; k < m_Trajectories.Length; k++)
                {
                    labels[k] = m_Trajectories[k].Name;
                    inPos[k] = m_Trajectories[k].GetPointAt(FrameNumber);
                }

                m_Subjects[i].NewFrameAvailable(ref labels, ref inPos);
            }
            // The subjects have moved, so the graph, the camera and the labels that follow them
            // are updated in that order, then both graph cursors move to this frame.
            SetGraphPosition();
            SetCameraPosition();
            m_GraphPage.SetHorizontalCursorValue(FrameNumber);
            m_FullScreenGraphPage.SetHorizontalCursorValue(FrameNumber);
        }

        /// <summary>
        /// The slider's value is truncated to a whole frame. NewFrame is raised first, only if
        /// someone is listening, and then the frame is shown.
        /// </summary>
        private void TBSlider_ValueChanged(object sender, RoutedPropertyChangedEventArgs<double> e)
        {
            if (NewFrame !=null)
                NewFrame(this, (int)TBSlider.Value);
            SetTime((int)TBSlider.Value);
        }

        /// <summary>
        /// Returns the frame last shown by SetTime.
        /// </summary>
        public int GetCurrentFrameNumber()
        {
            return m_CurrentFrame;
        }

        /// <summary>
        /// Raises the slider's Maximum and restores it, so the range ends where it started after
        /// two Maximum changes.
        /// </summary>
        public void UpdateTimebar()
        {
            TBSlider.Maximum = TBSlider.Maximum + 1;
            TBSlider.Maximum = TBSlider.Maximum - 1;
        }

        /// <summary>
        /// Hides every value visual and forgets it. Its text blocks are left for
        /// ClearValueTextblockPositions to remove.
        /// </summary>
        public void ClearVisualized()
        {
            foreach (Base3D base3d in m_VisualizedValues)
                base3d.Hide();
            m_VisualizedValues.Clear();
        }

        /// <summary>
        /// Shows the given value series as traces in the graph pages, or hides the graph when there are none
        /// </summary>
        /// <param name="name"></param>
        /// <param name="values"></param>
        /// <param name="startFrameNumber"></param>
        public void VisualizeGraph(string name, ref double[][] values, int startFrameNumber)
        {
            // Both graph pages are always emptied first, so a null series list leaves them blank
            // and lowers the graph.
            m_GraphPage.RemoveAllTraces();
            m_FullScreenGraphPage.RemoveAllTraces();
            if (values == null)
            {
                ShowOrHideGraph(false);
                return;
            }
            // Each series is added to both pages in the same colour, taken from m_Colours by
            // index.
            for(int i = 0; i < values.Length;i++)
            {
                m_GraphPage.AddTrace(name, m_Colours[i], ref values[i]);
                m_FullScreenGraphPage.AddTrace(name, m_Colours[i], ref values[i]);
            }

            // The horizontal range is taken from the first series. For example, start frame 100
            // with 50 samples gives 100 to 149.
            m_GraphPage.SetHorizontalRange(startFrameNumber, startFrameNumber + values[0].Length - 1);
            m_FullScreenGraphPage.SetHorizontalRange(startFrameNumber, startFrameNumber + values[0].Length - 1);
            // Raises the graph only if the checkbox preference allows it.
            ShowOrHideGraph(m_bShowGraph);
        }

        /// <summary>
        /// Visualize the value as 3D visuals generated from the child elements of a "Visual" element
        /// </summary>
        /// <param name="xe"></param>
        public void VisualizeValue(ref XElement xe)
        {
            // Earlier visuals and their value text are removed before the new ones are built. An
            // element not named "Visual" just leaves the scene cleared.
            ClearVisualized();
            ClearValueTextblockPositions();
            if (xe.Name.LocalName == "Visual")
            {
                string strValueName = "";
                // Text such as "Name: Value" is shared by every visual built from this element,
                // and only when both attributes are present. Otherwise it stays empty, and
                // SetValueTextblockPosition shows no text for these visuals.
                if (xe.Attribute("Name") != null && xe.Attribute("Value") != null)
                    strValueName = string.Concat(xe.Attribute("Name").Value, ": ", xe.Attribute("Value").Value);
                
                 
                foreach (XElement elem in xe.Elements())
                {
                    // Each child element may or may not produce a visual. Children that produce
                    // none are skipped, and each one that does is updated from its own element.
                    Base3D base3d = Base3D.GenerateVisual(elem, strValueName, ref m_V3D);
                    if (base3d != null)
                    {
                        base3d.UpdateVisual(elem);
                        m_VisualizedValues.Add(base3d);
                    }
                }
            }

            SetValueTextblockPosition();
        }

        /// <summary>
        /// The graph animates only once a trial is loaded. Before that, only the preference is
        /// stored for VisualizeGraph to use.
        /// </summary>
        private void ShowGraphCheckBox_Checked(object sender, RoutedEventArgs e)
        {
            m_bShowGraph = true;
            if (m_C3D != null)
                ShowOrHideGraph(m_bShowGraph);
        }

        private void ShowGraphCheckBox_Unchecked(object sender, RoutedEventArgs e)
        {
            m_bShowGraph = false;
            if (m_C3D != null)
                ShowOrHideGraph(m_bShowGraph);
        }

        /// <summary>
        /// Creates and places a label for every marker.
        /// </summary>
        private void ShowLabelsCheckBox_Checked(object sender, RoutedEventArgs e)
        {
            SetMarkerLabelPositions();
        }

        private void ShowLabelsCheckBox_Unchecked(object sender, RoutedEventArgs e)
        {
            ClearMarkerLabelPositions();
        }

        /// <summary>
        /// Builds and places the value text blocks for the current visuals.
        /// </summary>
        private void ShowValuesCheckBox_Checked(object sender, RoutedEventArgs e)
        {
            SetValueTextblockPosition();
        }

        /// <summary>
        /// Removes the value text blocks. The 3D visuals stay.
        /// </summary>
        private void ShowValuesCheckBox_Unchecked(object sender, RoutedEventArgs e)
        {
            ClearValueTextblockPositions();
        }
    }
}
