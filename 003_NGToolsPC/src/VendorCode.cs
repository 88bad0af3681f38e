/*
 * Supplies one fixed string constant to callers through a static read-only property.
 */
namespace NGToolsPC
{
    public class VendorCode
    {
        private const string vendorCodeString = "<HASP_VENDOR_CODE>";

        public static string Code
        {
            get { return vendorCodeString; }
        }
    }
}
