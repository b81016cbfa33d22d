// Stand-in for the maker's licence library, which can't be had here. It checks nothing and
// always refuses: CheckLicense returns false and shows no registration window.
namespace Torsavan.Lic
{
    public static class LicenseLib
    {
        public static bool CheckLicense(string UserName, string UserKey, string AppName, string AppVersion, string AppDescription, string AppCompany, string AppRegisterLicense, string AppWebsite, string AppHomepage, bool DisplayRegistrationWindow, bool DisplayErrors)
        {
            return false;
        }
    }
}
