// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: XmlLanguage.
namespace System.Windows.Markup
{
    public sealed partial class XmlLanguage
    {
        XmlLanguage(string tag) { IetfLanguageTag = tag; }
        public string IetfLanguageTag { get; private set; }
        /// <summary>
        /// A null tag is accepted here, unlike Silverlight, which throws ArgumentNullException.
        /// </summary>
        public static XmlLanguage GetLanguage(string ietfLanguageTag) { return new XmlLanguage(ietfLanguageTag); }
        public override bool Equals(object o) { var x = o as XmlLanguage; return x != null && x.IetfLanguageTag == IetfLanguageTag; }
        public override int GetHashCode() { return IetfLanguageTag.GetHashCode(); }
    }
}
