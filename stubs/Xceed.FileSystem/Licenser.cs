// Stand-in for the licence check of Xceed.FileSystem core. It always refuses; no key, setting or file
// unlocks it here.
using System.ComponentModel;

namespace Xceed.FileSystem.Windows
{
  public static class Licenser
  {
    public static void VerifyLicense()
    {
      throw new LicenseException(null, null, "No valid licence is installed for this component.");
    }
  }
}
