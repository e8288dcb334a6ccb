/*
 * A static front for native license calls. Initialize hands license data to the native side, and
 * IsLicensed maps any non-zero result to true. Two getters read per-module text into 128-character
 * buffers whose capacity is passed as the size. The class holds no fields or handle of its own.
 */
namespace PelreNex.SDK
{
    public static class LLicenseManager
    {
        public static void Initialize(string licenseData)
        {
            NativeMethods.LicenseInitialize(licenseData);
        }

        public static bool IsLicensed(string moduleName)
        {
            return NativeMethods.LicenseIsLicensed(moduleName) != 0;
        }

        public static string GetUpdateExpirationDate(string moduleName)
        {
            var sb = new System.Text.StringBuilder(128);
            NativeMethods.LicenseGetUpdateExpirationDate(moduleName, sb, sb.Capacity);
            return sb.ToString();
        }

        public static string GetIssuedTo(string moduleName)
        {
            var sb = new System.Text.StringBuilder(128);
            NativeMethods.LicenseGetIssuedTo(moduleName, sb, sb.Capacity);
            return sb.ToString();
        }
    }
}
