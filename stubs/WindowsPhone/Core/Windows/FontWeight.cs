// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: FontWeight(s), FontStyle(s).
namespace System.Windows
{
    public partial struct FontWeight
    {
        internal int Weight;
        internal string Name;
        internal FontWeight(int w, string name) { Weight = w; Name = name; }
        public static bool operator ==(FontWeight a, FontWeight b) { return a.Weight == b.Weight; }
        public static bool operator !=(FontWeight a, FontWeight b) { return a.Weight != b.Weight; }
        public override bool Equals(object o) { return o is FontWeight && this == (FontWeight)o; }
        public override int GetHashCode() { return Weight; }
        public override string ToString() { return Name ?? "Normal"; }
    }

    public static partial class FontWeights
    {
        /// <summary>
        /// Only five of Silverlight's FontWeights values exist here; Thin, ExtraLight, Medium,
        /// ExtraBold and ExtraBlack are absent.
        /// </summary>
        public static FontWeight Light { get { return new FontWeight(300, "Light"); } }
        public static FontWeight Normal { get { return new FontWeight(400, "Normal"); } }
        public static FontWeight SemiBold { get { return new FontWeight(600, "SemiBold"); } }
        public static FontWeight Bold { get { return new FontWeight(700, "Bold"); } }
        public static FontWeight Black { get { return new FontWeight(900, "Black"); } }
    }

    public partial struct FontStyle
    {
        internal int Value;
        internal FontStyle(int v) { Value = v; }
        public static bool operator ==(FontStyle a, FontStyle b) { return a.Value == b.Value; }
        public static bool operator !=(FontStyle a, FontStyle b) { return a.Value != b.Value; }
        public override bool Equals(object o) { return o is FontStyle && this == (FontStyle)o; }
        public override int GetHashCode() { return Value; }
        public override string ToString() { return Value == 1 ? "Italic" : "Normal"; }
    }

    public static partial class FontStyles
    {
        /// <summary>
        /// No Italic member here, unlike Silverlight's FontStyles.
        /// </summary>
        public static FontStyle Normal { get { return new FontStyle(0); } }
    }
}
