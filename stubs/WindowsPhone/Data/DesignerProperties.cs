// Stand-in for Silverlight's System.ComponentModel.DesignerProperties: nothing runs in a designer here.
namespace System.ComponentModel
{
    /// <summary>Tells whether code runs inside a design tool.</summary>
    public static partial class DesignerProperties
    {
        /// <summary>Always false unless set: there is no design tool.</summary>
        public static bool IsInDesignTool { get; set; }
    }
}
