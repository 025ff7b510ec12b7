// Stand-in for the 3-D chart library (Nevron.Chart, Nevron.GraphicsCore, Nevron): the enums the program names.
namespace Nevron
{
    public enum HorzAlign { Left, Center, Right }
    public enum VertAlign { Top, Center, Bottom }
}
namespace Nevron.GraphicsCore
{
    public enum NGraphicsUnit { Pixel, Point, Millimeter, Inch, Display, Document }
    public enum NRelativeUnit { ParentPercentage, RootPercentage }
}
namespace Nevron.Chart
{
    public enum PanelDockMode { None, Top, Bottom, Left, Right, Fill }
    public enum ChartWallType { Back, Left, Floor, Right, Front, Top }
    public enum LegendExpandMode { RowsOnly, ColsOnly, RowsFixed, ColsFixed }
    public enum LegendMode { Automatic, Manual, Disabled }
    public enum LegendMarkShape { None, Rectangle, Ellipse, Triangle, InvertedTriangle, Diamond }
    public enum LegendSymbolDisplayType { Symbol, NoSymbol }
    public enum SeriesLegendMode { None, Series, DataPoints, SeriesLogic }
    public enum PredefinedLightModel { None, NorthernLights, ShinyTopLeft, ShinyCameraLight, GlitterTopLeft, SoftTopLeft, MetallicLustre }
    public enum PredefinedProjection { Orthogonal, Perspective, PerspectiveTilted, OrthogonalHalfElevated }
    public enum ShadingMode { Flat, Smooth }
    public enum ConstLineMode { Line, Plane }
    public enum ProjectionPlane { MinX, MaxX, MinY, MaxY, MinZ, MaxZ }
    public enum AxisClipMode { Never, Always, Auto }
    public enum WallVisibilityMode { Auto, Visible, Hidden }
    public enum VisibilityMode { Auto, Visible, Hidden }
    public enum LineSegmentShape { Line, Tape, Tube, Ellipsoid }
    public enum SurfaceFrameMode { None, Mesh, Contour, MeshContour, Dots }
    public enum SurfaceFillMode { None, Uniform, Zone, CustomColors }
    public enum SeriesType { Bar, Line, Point, MeshSurface, Area, Pie }
    public enum BoundsMode { None, Fit, Stretch }
    public enum MultiLineMode { Series, Overlapped, Stacked, StackedPercent }
    public enum MultiBarMode { Series, Clustered, Stacked, StackedPercent }
    public enum EmptyDataPointsValueMode { Skip, Zero, Average }
    public enum SeriesOriginMode { MinValue, CustomOrigin }
    public enum BarShape { Bar, Cylinder, Cone, InvertedCone, Pyramid, InvertedPyramid, Ellipsoid, SmoothEdgeBar, CutEdgeBar }
    public enum PointShape { Bar, Cylinder, Cone, InvertedCone, Pyramid, InvertedPyramid, Sphere, Ellipse, Triangle, Cross, Star }
    public enum StandardAxis { PrimaryY, PrimaryX, SecondaryY, SecondaryX, Depth }
    public enum AxisOrientation { Horizontal, Vertical, Depth }
    public enum AxisDockZone { FrontLeft, FrontRight, FrontBottom, FrontTop, BackLeft, BackRight, BackBottom, BackTop, BottomLeft, BottomRight, TopLeft, TopRight }
}
