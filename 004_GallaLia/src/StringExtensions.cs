namespace GallaLia
{
    internal static class StringExtensions
    {
        /// <summary>
        /// string.Format over the receiver: "GetCompanyList/{0}".FormatWith(true).
        /// </summary>
        public static string FormatWith(this string format, params object[] args)
        {
            return string.Format(format, args);
        }
    }
}
