/*
 * Renders a TickBar as three tinted horizontal bands with white tick lines and filled yellow event
 * markers. The trial events come from a static list that every instance shares. Callers fill the
 * list with AddEvent and empty it with ClearEvents. On each render, an event's Time is multiplied
 * by s_VideoFrameRate and one is added, giving a value on the bar's Minimum–Maximum scale; that
 * value is mapped across ActualWidth, and the event type picks the band and marker shape. Left
 * clicks are matched against event positions computed the same way, but without the added one.
 */
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using C3DLibrary;

namespace Workspace
{
    public class MyTickBar : TickBar
    {
        /// <summary>
        /// Marker outlines are (x, y) offsets from the event's point, with x relative to its pixel
        /// column and y running down from the band top. This one is a diamond 8 wide and 8 high.
        /// </summary>
        static double[,] s_FootContactSymbol = {
                                                            {0,0},
                                                            {4,4},
                                                            {0,8},
                                                            {-4,4},
                                                            {0,0}
                                                        };

        /// <summary>
        /// An arrowhead at the top on a stem 2 wide, resting on a bar 8 wide, 8 high overall.
        /// </summary>
        static double[,] s_FootOffSymbol = {
                                                  {0,0},
                                                  {3,3},
                                                  {1,3},
                                                  {1,7},
                                                  {4,7},
                                                  {4,8},
                                                  {-4,8},
                                                  {-4,7},
                                                  {-1,7},
                                                  {-1,3},
                                                  {-3,3},
                                                  {0,0}
                                              };

        /// <summary>
        /// A bar 4 wide and 8 high.
        /// </summary>
        static double[,] s_GeneralSymbol = {
                                                         {0,0},
                                                         {2,0},
                                                         {2,8},
                                                         {-2,8},
                                                         {-2,0},
                                                         {0,0}
                                                     };

        /// <summary>
        /// A tall bar 7 wide and 24 high, pointed at both ends; it can reach past the top band on a
        /// short bar.
        /// </summary>
        static double[,] s_CustomEventSymbol = {
                                                  {0,0},
                                                  {3,3},
                                                  {3,21},
                                                  {0,24},
                                                  {-4,21},
                                                  {-4,3},
                                                  {0,0}
                                              };

        /// <summary>
        /// Scales an event's Time onto the bar's value axis. With 100, a Time of 0.25 gives 25,
        /// which OnRender then draws at 26.
        /// </summary>
        public static double s_VideoFrameRate = 100;

        /// <summary>
        /// Static, so events added once appear on every MyTickBar instance.
        /// </summary>
        static List<TrialEvent> s_Events = new List<TrialEvent>();

        /// <summary>
        /// With true every event is removed; with false only events whose Permanent is false are
        /// removed.
        /// </summary>
        public static void ClearEvents(bool bClearPermanentEvents)
        {
            if (bClearPermanentEvents)
                s_Events.Clear();
            else
            {
                // The loop walks backwards so RemoveAt, which shifts later items down, never skips
                // one.
                for (int i = s_Events.Count - 1; i >= 0; i--)
                    if (!s_Events[i].Permanent)
                        s_Events.RemoveAt(i);
            }
        }

        /// <summary>
        /// Appends without checking for duplicates, and nothing here redraws the bar, so the marker
        /// shows on the next render.
        /// </summary>
        public static void AddEvent(float t, EC3DValnebexEventTypes type)
        {
            s_Events.Add(new TrialEvent(t, type));
        }

        /// <summary>
        /// Builds the event from the entry at index in file through the TrialEvent constructor.
        /// </summary>
        public static void AddEvent(int index, ref C3DFile file)
        {
            s_Events.Add(new TrialEvent(index, ref file));
        }

        protected override void OnMouseLeftButtonUp(MouseButtonEventArgs e)
        {
            // Position is relative to this bar, in the same pixel space OnRender uses.
            Point p = e.MouseDevice.GetPosition(this);

            foreach (TrialEvent evt in s_Events)
            {
                double x = evt.Time * s_VideoFrameRate;

                if ((x < Minimum) || (x > Maximum))
                    continue;

                x = ActualWidth * (x - Minimum) / (Maximum - Minimum);
                // Truncated to a whole pixel, as in OnRender.
                x = (int)x;

                // The hit window runs from 4 pixels left to 3 right of the column; a column of 50
                // accepts X from 46 to 53, with any Y at or below the top edge.
                if (p.X >= x - 4 && p.X <= x + 3 && p.Y >= 0)
                {
                    double y = p.Y;
                }
            }

            // Passes the click on so TickBar's own handling still runs.
            base.OnMouseLeftButtonUp(e);
        }

        protected override void OnRender(DrawingContext dc)
        {
            // Aliased edges keep the 1-pixel lines and integer-placed markers sharp instead of
            // blurred across two pixels.
            VisualEdgeMode = EdgeMode.Aliased;

            // Bands are thirds of the height. Below, Left events go in the top third, Right in the
            // middle and Lower in the bottom. symbolIndex picks the marker shape, not the
            // band.
            Rect leftBand = new Rect(0, 0, ActualWidth, ActualHeight / 3);
            Rect rightBand = new Rect(0, ActualHeight / 3, ActualWidth, ActualHeight / 3);
            Rect lowerBand = new Rect(0, 2 * ActualHeight / 3, ActualWidth, ActualHeight / 3);

            // Alpha 128 makes each band half-transparent dark red, green or blue.
            Color c0 = Color.FromArgb(128, 128, 0, 0);
            Color c1 = Color.FromArgb(128, 0, 128, 0);
            Color c2 = Color.FromArgb(128, 0, 0, 128);

            dc.DrawRectangle(new SolidColorBrush(c0), null, leftBand);
            dc.DrawRectangle(new SolidColorBrush(c1), null, rightBand);
            dc.DrawRectangle(new SolidColorBrush(c2), null, lowerBand);

            Pen p = new Pen(Brushes.White, 1);
            // White lines mark both ends of the range.
            dc.DrawLine(p, new Point(0, 0), new Point(0, ActualHeight));
            dc.DrawLine(p, new Point(ActualWidth, 0), new Point(ActualWidth, ActualHeight));

            foreach (double t in Ticks)
            {
                // Linear map with Minimum at 0 and Maximum at ActualWidth; with Minimum 0, Maximum
                // 200, width 400 and a tick at 50, x is 100.
                double x = ActualWidth * (t - Minimum) / (Maximum - Minimum);
                dc.DrawLine(p, new Point(x, 0), new Point(x, ActualHeight));
            }

            foreach (TrialEvent evt in s_Events)
            {
                double t = evt.Time * s_VideoFrameRate;
                // One is added before the range check and the mapping, so a Time of 0.25 at rate
                // 100 lands at value 26.
                t = 1 + t;

                // Events outside Minimum to Maximum are skipped, not clamped to an edge.
                if ((t < Minimum) || (t > Maximum))
                    continue;

                t = ActualWidth * (t - Minimum) / (Maximum - Minimum);
                // Truncated so the marker's integer offsets land on whole pixel columns.
                t = (int)t;

                double y = -1.0;
                int symbolIndex = -1;

                // y is the top of the event's band; Custom events use the top band with the tall
                // marker.
                switch (evt.EventType)
                {
                    case EC3DValnebexEventTypes.ForeContactLeft:
                        y = 0.0;
                        symbolIndex = 0;
                        break;
                    case EC3DValnebexEventTypes.ForeOffLeft:
                        y = 0.0;
                        symbolIndex = 1;
                        break;
                    case EC3DValnebexEventTypes.GeneralLeft:
                        y = 0.0;
                        symbolIndex = 2;
                        break;
                    case EC3DValnebexEventTypes.ForeContactRight:
                        y = ActualHeight / 3;
                        symbolIndex = 0;
                        break;
                    case EC3DValnebexEventTypes.ForeOffRight:
                        y = ActualHeight / 3;
                        symbolIndex = 1;
                        break;
                    case EC3DValnebexEventTypes.GeneralRight:
                        y = ActualHeight / 3;
                        symbolIndex = 2;
                        break;
                    case EC3DValnebexEventTypes.ForeContactLower:
                        y = 2 * ActualHeight / 3;
                        symbolIndex = 0;
                        break;
                    case EC3DValnebexEventTypes.ForeOffLower:
                        y = 2 * ActualHeight / 3;
                        symbolIndex = 1;
                        break;
                    case EC3DValnebexEventTypes.GeneralLower:
                        y = 2 * ActualHeight / 3;
                        symbolIndex = 2;
                        break;
                    case EC3DValnebexEventTypes.Custom:
                        y = 0.0;
                        symbolIndex = 3;
                        break;
                }

                // Event types missing from the switch leave y and symbolIndex at -1 and are not drawn.
                if (y >= 0 && symbolIndex >= 0)
                {
                    PolyLineSegment polyLineSegment = new PolyLineSegment();
                    double[,] symbol = null;

                    switch (symbolIndex)
                    {
                        case 0:
                            symbol = s_FootContactSymbol;
                            break;

                        case 1:
                            symbol = s_FootOffSymbol;
                            break;

                        case 2:
                            symbol = s_GeneralSymbol;
                            break;

                        case 3:
                            symbol = s_CustomEventSymbol;
                            break;
                    }

                    // Each row adds the point (t + dx, y + dy); the first and last rows are {0,0},
                    // so the outline closes at StartPoint.
                    for (int i = 0; i < symbol.GetLength(0); i++)
                        polyLineSegment.Points.Add(new Point(t + symbol[i, 0], y + symbol[i, 1]));

                    // The figure is filled in yellow with no pen, so the filled outline alone
                    // forms the marker.
                    PathFigure pathFigure = new PathFigure();
                    pathFigure.Segments.Add(polyLineSegment);
                    pathFigure.StartPoint = new Point(t, y);

                    //Define the PathGeometry
                    PathGeometry pathGeometry = new PathGeometry();
                    pathGeometry.Figures.Add(pathFigure);

                    // Draw the PathGeometry
                    dc.DrawGeometry(Brushes.Yellow, null, pathGeometry);
                }
            }
        }
    }
}
