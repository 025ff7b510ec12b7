using System.ComponentModel;
using System;
using Extreme.Mathematics;

namespace Extreme
{
    #region Parameter Checks

    internal static class ArgumentCheck
    {
        public static void NotNull(object param, string name)
        {
            if (object.ReferenceEquals(param,null))
                throw new ArgumentNullException(name);
        }

        /// <summary>
        /// upper is exclusive: val must satisfy lower &lt;= val &lt; upper.
        /// </summary>
        public static void InRange(int val, int lower, int upper, string name)
        {
            if (val < lower || val >= upper)
                throw new ArgumentOutOfRangeException(name);
        }

        public static void AtLeast(int val, int lower, string name)
        {
            if (val < lower)
                throw new ArgumentOutOfRangeException(name);
        }

        /// <summary>
        /// Each index must satisfy lower &lt;= index &lt; upper.
        /// </summary>
        public static void CheckIndexRange(int[] indexes, int lower, int upper)
        {
            foreach (int index in indexes)
                InRange(index, lower, upper, "indexes");
        }
    }

    internal static partial class ThrowHelper
    {
        public static void ThrowArgumentOutOfRange(string paramName)
        {
            throw new ArgumentOutOfRangeException(paramName);
        }

        public static void ThrowInvalidOperation(string methodName)
        {
            string message = StringResources.GetString(methodName);
            throw new InvalidOperationException(message);
        }

        public static void ThrowInvalidOperation()
        {
            throw new InvalidOperationException();
        }

        public static void ThrowDimensionMismatch(string name)
        {
            throw new DimensionMismatchException(DimensionType.Length, name, DimensionType.Length);
        }

        public static void ThrowDimensionMismatch(string name1, string name2)
        {
            throw new DimensionMismatchException(DimensionType.Length, name1, DimensionType.Length, name2);
        }

        public static void ThrowNoSample()
        {
            throw new InvalidOperationException(StringResources.GetString("testOneNoSample"));
        }
    }

    #endregion

    /// <summary>
    /// Represents the license for Extreme.Numerics.
    /// </summary>
    [System.ComponentModel.LicenseProvider(typeof(LicenseProvider))]
    public sealed class License : System.ComponentModel.Component
    {
        private System.ComponentModel.Container components;
        internal System.ComponentModel.License licenseInternal;
        private static bool isLicenseReady;
        internal static License instance;

        private static bool allowDesignTimeLicenseAtRuntime;

        /// <summary>
        /// Creates a new instance of the License class.
        /// </summary>
        /// <param name="container"></param>
        public License(System.ComponentModel.IContainer container)
        {
            // Validates the license. If the license is not 
            // verified, an exception will be thrown. 
            this.licenseInternal =
                System.ComponentModel.LicenseManager.Validate(typeof(License), this);
            //
            // Required for Windows.Forms Class Composition Designer support
            //
            container.Add(this);
            //
            // CODEGEN: This call is required by the Win Forms component designer.
            //
            this.InitializeComponent();
        }

        /// <summary>
        /// Creates a new instance of the License class.
        /// </summary>
        public License()
        {
            this.licenseInternal =
                System.ComponentModel.LicenseManager.Validate(typeof(License), this);
            this.InitializeComponent();
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }

        /// <summary>
        /// The shared instance is created at most once. A LicenseException is passed on to the
        /// caller, and the ready flag is set only after validation succeeds.
        /// </summary>
        private static bool CheckLicense()
        {
            try
            {
                if (instance == null)
                {
                    instance = new License();
                }
            }
            catch (System.ComponentModel.LicenseException)
            {
                throw;
            }

            isLicenseReady = true;
            return true;
        }

        /// <summary>
        /// Verifies a user-specific serial number and adds it to the component.
        /// </summary>
        /// <param name="username">The name of the licensed user.</param>
        /// <param name="organization">The name of the licensing organization.</param>
        /// <param name="serialNumber">The serial number.</param>
        /// <returns>True if the serial number is valid.</returns>
        public static bool Verify(string username, string organization,
            string serialNumber)
        {
            // Once any check has succeeded, later calls return true without looking at their
            // arguments.
            if (!isLicenseReady)
                isLicenseReady =
                    LicenseProvider.CheckFullLicense(username, organization, serialNumber);
            return isLicenseReady;
        }

        /// <summary>
        /// Verifies a trial key and initializes the component.
        /// </summary>
        /// <param name="trialKey">The serial number.</param>
        /// <returns>True if the trial key is valid.</returns>
        public static bool Verify(string trialKey)
        {
            // Once any check has succeeded, later calls return true without looking at their
            // arguments.
            if (!isLicenseReady)
                isLicenseReady =
                    LicenseProvider.CheckTrialKey(trialKey) == 0;
            return isLicenseReady;
        }

        /// <summary>
        /// This validates lazily on first use and throws LicenseException if no license is
        /// accepted.
        /// </summary>
        internal static bool EnsureLicensed()
        {
            if (!isLicenseReady)
                return License.CheckLicense();
            else
                return true;
        }

        /// <summary>
        /// Gets or sets a value indicating whether another license should be accepted
        /// at run time if the license that is present at
        /// compile-time is not available at run time.
        /// </summary>
        /// <value>False by default.</value>
        /// <remarks>
        /// In normal operations, you should leave this value at its
        /// default. Set it to <see langword="true"/> only if you don't want
        /// to create a runtime licenses.licx file, luse the old schema
        /// instead. In that case, any full license that is presented at
        /// design time (that is, when you compile the application) will
        /// be permitted to create components from Extreme.Numerics
        /// at run time. The new licensing schema lets you create runtime
        /// licenses by including a file called licenses.licx
        /// in your project, and will thus not let any of your colleagues
        /// run an application unless they have the appropriate license.
        /// </remarks>
        public static bool AllowDesignTimeLicenseAtRuntime
        {
            get { return License.allowDesignTimeLicenseAtRuntime; }
            set { License.allowDesignTimeLicenseAtRuntime = value; }
        }

        /// <summary>
        /// Gets the name of the user this license is issued to.
        /// </summary>
        /// <value>The name of the user, or "LicensedUser"
        /// if the license is not user-specific.</value>
        internal static string UserName
        {
            get
            {
                bool ok = License.EnsureLicensed();
                string key = License.instance.licenseInternal.LicenseKey;
                // This parses the key format built by DesignLicense, "…Name: {user}. Company:
                // {org}". An offset of 6 skips "Name: ", and the length subtracts 8, that is 6
                // plus 2 for the ". " before "Company: ". It relies on "Company: " following the
                // name.
                int i1 = key.IndexOf("Name: ");
                if (i1 >= 0)
                {
                    int i2 = key.IndexOf("Company: ");
                    return key.Substring(i1 + 6, i2 - i1 - 8);
                }
                else
                    return LicenseProvider.GetSetting("LicensedUser");
            }
        }

        /// <summary>
        /// Gets the name of the organization this license is issued to.
        /// </summary>
        /// <value>The name of the organization, or "LicensedCompany"
        /// if the license is not user-specific.</value>
        internal static string Organization
        {
            get
            {
                License.EnsureLicensed();
                string key = License.instance.licenseInternal.LicenseKey;
                int i1 = key.IndexOf("Company: ");
                if (i1 >= 0)
                {
                    // An offset of 9 skips "Company: ". The organization runs to the end of the
                    // key.
                    return key.Substring(i1 + 9);
                }
                else
                    return LicenseProvider.GetSetting("LicensedCompany");
            }
        }

        /// <summary>
        /// Gets a value indicating whether this license is a design-time license.
        /// </summary>
        public static bool IsDesignTimeLicense
        {
            get
            {
                // These properties read the shared instance directly, so a license must already
                // have been created.
                DesignLicense ldl = License.instance.licenseInternal as DesignLicense;
                if (object.ReferenceEquals(ldl, null))
                    return false;
                else
                    return ldl.IsDesignTimeLicense;
            }
        }

        /// <summary>
        /// Gets a value indicating whether this is an evaluation license.
        /// </summary>
        public static bool IsEvaluationVersion
        {
            get
            {
                return License.instance.licenseInternal is EvaluationLicense;
            }
        }

        /// <summary>
        /// Performs object-defined tasks associated with freeing, releasing, or resetting resources.
        /// </summary>
        /// <param name="disposing"><see langword="true"/> to release both managed and unmanaged resources; 
        /// <see langword="false"/> to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }

    internal class EvaluationLicense : System.ComponentModel.License
    {
        private string key;

        public EvaluationLicense(string key)
        {
            this.key = key;
        }

        public EvaluationLicense()
        { }

        public override string LicenseKey
        {
            get
            {
                // The default text is used when no key is supplied.
                return key ?? "License for Evaluation only.";
            }
        }

        public override void Dispose()
        { }
    }

    internal class DesignLicense : System.ComponentModel.License
    {
        internal const string version = "Fully licensed component library.";
        string key;
        bool designTime;

        internal DesignLicense(string key)
        {
            this.key = key;
            this.designTime = false;
        }

        internal DesignLicense(string userName, string organization,
            bool isDesignTimeLicense)
        {
            this.key = string.Format("Fully licensed component library. Name: {0}. " +
                "Company: {1}",
                userName, organization);
            this.designTime = isDesignTimeLicense;

            // A design-time license is refused at run time unless AllowDesignTimeLicenseAtRuntime
            // is set. That flag must therefore be set before the first license validation.
            if (isDesignTimeLicense &&
                !License.AllowDesignTimeLicenseAtRuntime)
                throw new System.ComponentModel.LicenseException(typeof(License), null,
                  "A runtime license could not be found, and " +
                  "Extreme.License.AllowDesignTimeLicenseAtRuntime " +
                  " is set to false. " +
                  "Please see the readme file for details on creating a " +
                  "licenses.licx file to create a runtime license.");
        }

        public override void Dispose()
        { }

        public override string LicenseKey
        {
            get { return this.key; }
        }

        internal bool IsDesignTimeLicense
        {
            get { return this.designTime; }
        }
    }
}
