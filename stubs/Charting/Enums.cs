// Stand-in for the framework's Charting controls (Mono's copy does not work): the enumeration members the callers
// set (TextOrientation.Auto is the default the drawing tells from Horizontal).
using System;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public enum SeriesChartType { Point, Line, Column, RangeColumn }

    public enum ChartValueType { Int32 }

    public enum DateTimeIntervalType { Number }

    public enum TextOrientation { Auto, Horizontal }

    public enum LabelMarkStyle { None }

    public enum ChartDashStyle { Dash, DashDot, DashDotDot, Dot, Solid }

    [Flags]
    public enum AreaAlignmentOrientations { Vertical = 1, Horizontal = 2 }

    [Flags]
    public enum LabelAutoFitStyles { IncreaseFont = 1, DecreaseFont = 2, WordWrap = 64 }
}
