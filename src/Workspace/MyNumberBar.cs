/*
 * Draws numeric labels under a TickBar. The Minimum value is centred on the left edge and the
 * Maximum on the right edge. Each tick value is then placed at its proportional position, and a
 * label is skipped when it would collide with a neighbour. Every label is 10-point white Verdana,
 * formatted with the en-US culture.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;


namespace Workspace
{
    public class MyNumberBar : TickBar
    {
        protected override void OnRender(DrawingContext dc)
        {

            string text;
            text = ((int)Minimum).ToString();
            FormattedText ftext = new FormattedText(text, System.Globalization.CultureInfo.GetCultureInfo("en-us"),
                FlowDirection.LeftToRight, new Typeface("Verdana"), 10, Brushes.White);
            dc.DrawText(ftext, new Point(-ftext.Width / 2, 0));
            // lastX is the right edge of the last label drawn, starting at the right edge of the
            // Minimum label.
            Double lastX = ftext.Width / 2;
            
            text = ((int)Maximum).ToString();
            ftext = new FormattedText(text, System.Globalization.CultureInfo.GetCultureInfo("en-us"),
                FlowDirection.LeftToRight, new Typeface("Verdana"), 10, Brushes.White);

            dc.DrawText(ftext, new Point(ActualWidth - (ftext.Width / 2), 0));
            // Left edge of the Maximum label, which every tick label must end before.
            double lastMaxX = ActualWidth - (ftext.Width / 2);
            
            foreach (double p in Ticks)
            {
                // Values are truncated toward zero, so a tick at 2.7 is labelled 2.
                text = ((int)p).ToString();
                ftext = new FormattedText(text, System.Globalization.CultureInfo.GetCultureInfo("en-us"),
                FlowDirection.LeftToRight, new Typeface("Verdana"), 10, Brushes.White);

                //where is this tick point?
                double tickX = ActualWidth * (p - Minimum) / (Maximum - Minimum);

                // Skips any label that would overlap the previous one or reach the Maximum label.
                // A label 20 wide at tickX 100 needs lastX < 90 and lastMaxX > 110.
                if((tickX - (ftext.Width / 2) > lastX) && ((tickX + (ftext.Width / 2)) < lastMaxX))
                {
                    dc.DrawText(ftext, new Point(tickX - (ftext.Width / 2), 0));
                    // Moves lastX to this label's right edge, so the next label must start after
                    // it.
                    lastX = tickX + (ftext.Width / 2);
                }
                
            }
        }
    }
}
