using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Media;
using System.Windows.Shapes;

namespace GraphPage
{
    /// <summary>
    /// A widget to display size on a scale
    /// </summary>
    public class Ruler : Canvas
    {
        public static readonly DependencyProperty MaxProperty = DependencyProperty.Register("Max", typeof(double), typeof(Ruler), new FrameworkPropertyMetadata(100.0, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnMinMaxChanged));        
        /// <summary>
        /// Min shares Max's default of 100, so a ruler with neither set has an empty range and
        /// draws no ticks.
        /// </summary>
        public static readonly DependencyProperty MinProperty = DependencyProperty.Register("Min", typeof(double), typeof(Ruler), new FrameworkPropertyMetadata(100.0, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnMinMaxChanged));        
        public static readonly DependencyProperty HorizontalProperty = DependencyProperty.Register("Horizontal", typeof(bool), typeof(Ruler), new FrameworkPropertyMetadata(true, FrameworkPropertyMetadataOptions.AffectsRender));
        public static readonly DependencyProperty TickSizeProperty = DependencyProperty.Register("TickSize", typeof(int), typeof(Ruler), new FrameworkPropertyMetadata(5, FrameworkPropertyMetadataOptions.AffectsRender));
        public static readonly DependencyProperty EditMinProperty = DependencyProperty.Register("EditMin", typeof(Visibility), typeof(Ruler), new FrameworkPropertyMetadata(Visibility.Collapsed, FrameworkPropertyMetadataOptions.AffectsRender));
        public static readonly DependencyProperty EditMaxProperty = DependencyProperty.Register("EditMax", typeof(Visibility), typeof(Ruler), new FrameworkPropertyMetadata(Visibility.Collapsed, FrameworkPropertyMetadataOptions.AffectsRender));
        public static readonly DependencyProperty CurrentCursorValuePositionProperty = DependencyProperty.Register("CurrentCursorValuePosition", typeof(double), typeof(Ruler), new FrameworkPropertyMetadata(0.0, FrameworkPropertyMetadataOptions.AffectsRender));

        public double Max
        {
            get { return (double)GetValue(MaxProperty); }
            set { SetValue(MaxProperty, value); }
        }
        public double Min
        {
            get { return (double)GetValue(MinProperty); }
            set { SetValue(MinProperty, value); }
        }
        public bool Horizontal
        {
            get { return (bool)GetValue(HorizontalProperty); }
            set { SetValue(HorizontalProperty, value); }
        }
        public int TickSize
        {
            get { return (int)GetValue(TickSizeProperty); }
            set { SetValue(TickSizeProperty, value); }
        }
        public Visibility EditMin
        {
            get { return (Visibility)GetValue(EditMinProperty); }
            set { SetValue(EditMinProperty, value); }
        }
        public Visibility EditMax
        {
            get { return (Visibility)GetValue(EditMaxProperty); }
            set { SetValue(EditMaxProperty, value); }
        }
        public double CurrentCursorValue
        {
            get { return (double)GetValue(CurrentCursorValuePositionProperty); }
            // Stores a pixel offset, not the value: the value is mapped from Min..Max onto the
            // current width or height. With a width of 200, Min 0 and Max 50, setting 10 stores
            // 40. Min equal to Max gives an infinite or NaN offset.
            set { SetValue(CurrentCursorValuePositionProperty, Horizontal ? this.ActualWidth * (value - Min) / (Max - Min) : this.ActualHeight * (value - Min) / (Max - Min)); }
        }

        private static void OnMinMaxChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            // Changes that arrive while XAML is still initialising are skipped; EndInit builds the
            // ticks once all properties are set.
            if ((d as Ruler).m_bInitialized)
                (d as Ruler).CreateTickMarks();
        }

        private bool m_bInitialized;

        /// <summary>
        /// The initialised flag is set before building so later Min or Max changes rebuild the
        /// ticks.
        /// </summary>
        public override void EndInit()
        {
            base.EndInit();
            m_bInitialized = true;
            CreateTickMarks();
        }

        /// <summary>
        /// Creates the tick marks
        /// </summary>
        public void CreateTickMarks()
        {
            // Create dynamically the number of tick marks needed
            Children.Clear();

            double[] tickValues = CalcTickValues();

            Binding parentDimensionBinding;
            Binding newDimensionBinding;
            // Gathers every label's cross-axis size so the ruler can grow to fit its widest or
            // tallest label.
            MultiBinding multiBinding = new MultiBinding();

            for (int i = 0; i < tickValues.Length; ++i)
            {
                // Create tick mark
                TickMark tickMark = new TickMark(!Horizontal, TickSize);
                tickMark.Stroke = Brushes.Black;

                // Configure binding for tick mark
                parentDimensionBinding = new Binding(Horizontal ? "ActualHeight" : "ActualWidth");
                parentDimensionBinding.Source = this;

                // Place tick's width/height to equal parent's height for horizontal/vertical ticks
                tickMark.SetBinding(Horizontal ? TickMark.HeightProperty : TickMark.WidthProperty, parentDimensionBinding);

                newDimensionBinding = new Binding(Horizontal ? "ActualWidth" : "ActualHeight");
                newDimensionBinding.Source = this;
                // The tick's place as a fraction of the range; vertical rulers flip it so Min sits
                // at the bottom and Max at the top.
                double fraction = (tickValues[i] - Min) / (Max - Min);
                // Multiplying the ruler's live length by this fraction keeps each tick in place as
                // the ruler resizes.
                newDimensionBinding.Converter = new TickMarkPositionConverter(Horizontal ? fraction : 1.0 - fraction);

                tickMark.SetBinding(TickMark.PositionProperty, newDimensionBinding);

                // Add tick mark
                Children.Add(tickMark);
                
                // Create the label
                TextBlock label = new TextBlock();
                label.Text = tickValues[i].ToString();
                // The label shares the tick's position binding, so its edge follows the tick; the
                // margin below then centres it.
                label.SetBinding(Horizontal ? Canvas.LeftProperty : Canvas.TopProperty, newDimensionBinding);
                if (!Horizontal)
                    label.SetValue(Canvas.RightProperty, TickSize + 1.0);

                // This binding has the 'label' textblock look at itself (the height/width)
                // and then formats its margin so that the text is centered on the tickmark
                newDimensionBinding = new Binding(Horizontal ? "ActualWidth" : "ActualHeight");
                newDimensionBinding.Source = label;
                newDimensionBinding.Converter = new CenterConverter(!Horizontal, TickSize);
                label.SetBinding(TextBlock.MarginProperty, newDimensionBinding);

                parentDimensionBinding = new Binding(Horizontal ? "ActualHeight" : "ActualWidth");
                parentDimensionBinding.Source = label;
                multiBinding.Bindings.Add(parentDimensionBinding);

                // Add tick mark label
                Children.Add(label);
            }

            multiBinding.Converter = new HighestValueConverter();

            // The ruler's cross-axis size follows the largest label size; ticks and labels are
            // both in place by now, so no binding points at a missing child.
            SetBinding(Horizontal ? HeightProperty : WidthProperty, multiBinding);
        }

        private double[] CalcTickValues()
        {
            // An empty or inverted range yields no ticks, so CreateTickMarks draws nothing and the
            // division by Max - Min never runs there.
            if (Min >= Max)
                return new double[0];

            double factor = 1.0;
            bool odd = false;

            // Narrows the step until the span holds more than one step: factor is multiplied by 2
            // and 5 in turn, so the step runs 1, 0.5, 0.1, 0.05, 0.01. For Min 0 and Max 0.3 the
            // factor ends at 10, giving ticks 0, 0.1, 0.2, 0.3.
            while ((Max - Min) * factor <= 1.0)
                factor *= (odd = !odd) ? 2.0 : 5.0;

            // Widens the step until the span is under ten steps, dividing by 2 and 5 in turn so
            // the step runs 1, 2, 10, 20, 100. For Min 0 and Max 100 the factor ends at 0.01,
            // giving ticks 0 and 100; for Max 50 it ends at 0.05, giving 0, 20, 40.
            while ((Max - Min) * factor >= 10.0)
                factor /= (odd = !odd) ? 2.0 : 5.0;

            // Tick indices are whole multiples of the step, rounded inward so no tick falls
            // outside Min..Max. Min 3, Max 47 with factor 0.1 gives start 1 and end 4, so ticks
            // 10, 20, 30, 40.
            int start = (int)Math.Ceiling(Min * factor);
            int end = (int)Math.Floor(Max * factor);

            double[] values = new double[end - start + 1];

            for (int n = start; n <= end; ++n)
                values[n - start] = n / factor;

            return values;
        }
    }

    /// <summary>
    /// A ruler tick is represented by a line
    /// </summary>
    public class TickMark : Shape
    {
        public static readonly DependencyProperty PositionProperty =
            DependencyProperty.Register("Position", typeof(double), typeof(TickMark),
            new FrameworkPropertyMetadata(0.0, FrameworkPropertyMetadataOptions.AffectsRender));
        public double Position
        {
            get { return (double)GetValue(PositionProperty); }
            set { SetValue(PositionProperty, value); }
        }

        private bool m_bHorizontal;
        private int m_Length;

        /// <summary>
        /// Gets the geometry which represents the line
        /// </summary>
        protected override Geometry DefiningGeometry
        {
            get
            {
                if (!m_bHorizontal)
                    return new LineGeometry(new Point(Position, 0), new Point(Position, m_Length));
                else
                    return new LineGeometry(new Point(ActualWidth - m_Length, Position), new Point(ActualWidth, Position));
            }
        }

        public TickMark(bool bHorizontal, int length)
        {
            m_bHorizontal = bHorizontal;
            m_Length = length;
        }
    }

    /// <summary>
    /// A converter that converts between a given value and the value position for a tick mark
    /// </summary>
    public class TickMarkPositionConverter : IValueConverter
    {
        /// <summary>
        /// The fraction is fixed per tick at creation; a rebuild makes new converters instead of
        /// updating this one.
        /// </summary>
        private double m_MyFraction;

        public TickMarkPositionConverter(double fraction)
        {
            m_MyFraction = fraction;
        }

        /// <summary>
        /// Converts double parameter to double return value using fraction
        /// </summary>
        /// <param name="value">TickMark value</param>
        /// <param name="targetType"></param>
        /// <param name="parameter"></param>
        /// <param name="culture"></param>
        /// <returns>value * fraction</returns>
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            return (double)value * m_MyFraction;
        }

        /// <summary>
        /// Converts double parameter to double return value by dividing by fraction
        /// </summary>
        /// <param name="value"></param>
        /// <param name="targetType"></param>
        /// <param name="parameter"></param>
        /// <param name="culture"></param>
        /// <returns>value / fraction</returns>
        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // Fails for the tick at Min on a horizontal ruler, where the fraction is 0.
            return (double)value / m_MyFraction;
        }
    }
    /// <summary>
    /// A centering convertor that centers text on a TickMark
    /// </summary>
    public class CenterConverter : IValueConverter
    {
        private bool m_bVertical;
        private int m_TickSize;

        public CenterConverter(bool bVertical, int tickSize)
        {
            m_bVertical = bVertical;
            m_TickSize = tickSize;
        }

        /// <summary>
        /// Causes the text to be offset by half of its own size along the axis,
        /// and by the size of the tick across it
        /// </summary>
        /// <param name="value"></param>
        /// <param name="targetType"></param>
        /// <param name="parameter"></param>
        /// <param name="culture"></param>
        /// <returns>Thickness representing the label's margin</returns>
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // A label that has not been measured yet passes through unset, so its margin stays at
            // the default.
            if (value == DependencyProperty.UnsetValue)
                return DependencyProperty.UnsetValue;

            if (m_bVertical)
                return new Thickness(-m_TickSize, -(double)value / 2.0, 0, 0);
            else
                return new Thickness(-(double)value / 2.0, m_TickSize, 0, 0);
        }

        /// <summary>
        /// Not implemented
        /// </summary>
        /// <param name="value"></param>
        /// <param name="targetType"></param>
        /// <param name="parameter"></param>
        /// <param name="culture"></param>
        /// <returns></returns>
        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }

    /// <summary>
    /// A converter that gives the highest of several sizes, so the ruler is as thick as its
    /// largest label
    /// </summary>
    public class HighestValueConverter : IMultiValueConverter
    {
        /// <summary>
        /// Returns the largest double among the values; labels not measured yet are skipped
        /// </summary>
        /// <param name="values">Label sizes</param>
        /// <param name="targetType"></param>
        /// <param name="parameter"></param>
        /// <param name="culture"></param>
        /// <returns>The highest value, or 0 when there is none</returns>
        public object Convert(object[] values, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            double highest = 0.0;
            foreach (object value in values)
                if (value is double && (double)value > highest)
                    highest = (double)value;
            return highest;
        }

        /// <summary>
        /// Not implemented
        /// </summary>
        /// <param name="value"></param>
        /// <param name="targetTypes"></param>
        /// <param name="parameter"></param>
        /// <param name="culture"></param>
        /// <returns></returns>
        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
