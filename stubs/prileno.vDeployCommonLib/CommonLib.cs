// Stand-in for the maker's shared library of its deployment product (prileno.vDeployCommonLib), which is not part of this program and can't be had.
namespace prileno.vDeployCommonLib.Common
{
    /// <summary>
    /// Helpers of the deployment product.
    /// </summary>
    public static class CommonLib
    {
        /// <summary>
        /// Refills the reporting tab page of the deployment product for a data item. That tab page belongs to the
        /// deployment product and is not part of this program, so there is nothing to refill here.
        /// </summary>
        /// <param name="name">name of the data item</param>
        /// <param name="dataItemId">id of the data item</param>
        public static void FillReportingTabpage(string name, int dataItemId)
        {
        }
    }
}
