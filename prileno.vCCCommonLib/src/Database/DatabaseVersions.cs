/*
 * String constants naming each module database version in the four-part major.minor.build.revision
 * form of assembly versions, split into a plain series and a vRD series.
 */
namespace prileno.vCCCommonLib.Database
{
    /// <summary>
    /// Module versions a database can hold (the version of the module's install assembly that
    /// last installed it); None: not installed. The vVE values order as strings.
    /// </summary>
    public static class DatabaseVersions
    {
        /// <summary>
        /// An empty stored version equals None, so it reads as not installed.
        /// </summary>
        public const string None = "";

        public const string Version_2008_R2_SP1 = "2008.2.1.0";
        public const string Version_2011 = "2011.0.0.0";
        public const string Version_2011_R2 = "2011.2.0.0";
        public const string Version_2012 = "2012.0.0.0";
        public const string Version_2013 = "2013.0.0.0";
        public const string Version_8_0 = "8.0.0.0";
        public const string Version_8_0_1 = "8.0.1.0";
        public const string Version_8_1 = "8.1.0.0";
        public const string Version_8_1_1 = "8.1.1.0";

        /// <summary>
        /// The vRD series keeps the release in the second part and the patch in the third, so its
        /// values sit between the others: 2011.1.0.0 falls between Version_2011 (2011.0.0.0) and
        /// Version_2011_R2 (2011.2.0.0).
        /// </summary>
        public const string vRD_Version_2010_Pre = "2010.0.0.0";
        public const string vRD_Version_2010 = "2010.1.0.0";
        public const string vRD_Version_2010_R2 = "2010.2.0.0";
        public const string vRD_Version_2010_R2_Patch1 = "2010.2.1.0";
        public const string vRD_Version_2010_R2_Patch2 = "2010.2.2.0";
        public const string vRD_Version_2010_R2_Patch3 = "2010.2.3.0";
        public const string vRD_Version_2011 = "2011.1.0.0";
        public const string vRD_Version_2011_Patch1 = "2011.1.1.0";
        public const string vRD_Version_2011_Patch2 = "2011.1.2.0";
        public const string vRD_Version_2011_Patch3 = "2011.1.3.0";
        public const string vRD_Version_2012 = "2012.1.0.0";
        public const string vRD_Version_2012_Patch1 = "2012.1.1.0";
        public const string vRD_Version_2012_Patch2 = "2012.1.2.0";
        public const string vRD_Version_2012_Patch3 = "2012.1.3.0";
        public const string vRD_Version_2012_Patch4 = "2012.1.4.0";
        public const string vRD_Version_2012_Patch5 = "2012.1.5.0";
        public const string vRD_Version_2012_Patch6 = "2012.1.6.0";
        public const string vRD_Version_2012_Patch7 = "2012.1.7.0";
        public const string vRD_Version_2012_Patch7_1 = "2012.1.7.1";
    }
}
