// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: System.Windows.Ink (imported by the grid's files; no ink is used).
namespace System.Windows.Ink
{
    public sealed partial class StrokeCollection { }
}
