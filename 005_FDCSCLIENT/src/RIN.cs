/*
 * Plain holder of five public string fields, each starting as an empty string.
 */
namespace FDCS_CLIENT
{
    internal class RIN
    {
        public string ENTERED = "";
        public string RIN_NUMBER = "";
        public string SITE_CODE = "";
        public string SITE_NAME_MNEMONIC = "";
        public string STATUS = "";
    }
}
