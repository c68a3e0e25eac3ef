// Stand-in for Microsoft.Phone.Marketplace.LicenseInformation: the app counts as a trial unless a test says paid.
namespace Microsoft.Phone.Marketplace
{
    public sealed partial class LicenseInformation
    {
        static bool _isTrial = true;

        public bool IsTrial() { return _isTrial; }

        /// <summary>Stand-in: for tests only (nothing in the app or the host calls it); true is a trial copy.</summary>
        public static void SetIsTrialForTest(bool isTrial) { _isTrial = isTrial; }
    }
}
