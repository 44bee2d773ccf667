/*
 * Declares attributes that an assembly or class can carry several times, not inherited by
 * subclasses, to record a product version and license context. Each constructor turns null into an
 * empty string, so the fields are never null. The other three attribute types are marked obsolete
 * as errors, so any use of them fails compilation. Two of them derive from C1ProductInfoAttribute
 * and pass their values to its constructor.
 */
namespace C1.Util.Licensing
{
	/// <summary>
	/// Names the version and the license context of a product.
	/// </summary>
	[System.AttributeUsage(System.AttributeTargets.Assembly | System.AttributeTargets.Class, Inherited = false, AllowMultiple = true)]
	internal class C1ProductInfoAttribute : System.Attribute
	{
		internal readonly string Version;
		internal readonly string LicenseContext;
		public C1ProductInfoAttribute(string version, string licenseContext)
		{
			// Null and empty both become string.Empty. For example, new
			// C1ProductInfoAttribute(null, "x") gives Version "" and LicenseContext "x".
			Version = (string.IsNullOrEmpty(version)) ? string.Empty : version;
			LicenseContext = (string.IsNullOrEmpty(licenseContext)) ? string.Empty : licenseContext;
		}
	}

	/// <summary>
	/// No longer used.
	/// </summary>
	[System.Obsolete("This is no longer used, just remove it.", true)]
	[System.AttributeUsage(System.AttributeTargets.Assembly | System.AttributeTargets.Class, Inherited = false, AllowMultiple = true)]
	internal class ObsoleteLicenseInfoAttribute : System.Attribute
	{
		internal readonly string Company;
		internal readonly string Product;
		internal readonly string Version;
		public ObsoleteLicenseInfoAttribute(string company, string product, string version)
		{
			// Each of the three values follows the same null-to-empty rule as
			// C1ProductInfoAttribute.
			Company = (string.IsNullOrEmpty(company)) ? string.Empty : company;
			Product = (string.IsNullOrEmpty(product)) ? string.Empty : product;
			Version = (string.IsNullOrEmpty(version)) ? string.Empty : version;
		}
	}

	/// <summary>
	/// No longer used.
	/// </summary>
	[System.Obsolete("Replace with a C1ProductInfoAttribute.", true)]
	[System.AttributeUsage(System.AttributeTargets.Assembly | System.AttributeTargets.Class, Inherited = false, AllowMultiple = true)]
	internal class ObsoleteProductNameAttribute : C1ProductInfoAttribute
	{
		/// <summary>
		/// Passes null for the version, which the base constructor turns into an empty Version.
		/// </summary>
		public ObsoleteProductNameAttribute(string licenseContext) : base(null, licenseContext)
		{
		}
	}

	/// <summary>
	/// No longer used.
	/// </summary>
	[System.Obsolete("Replace with a C1ProductInfoAttribute.", true)]
	[System.AttributeUsage(System.AttributeTargets.Assembly | System.AttributeTargets.Class, Inherited = false, AllowMultiple = true)]
	internal class ObsoleteProductInfoAttribute : C1ProductInfoAttribute
	{
		public ObsoleteProductInfoAttribute(string version, string licenseContext) : base(version, licenseContext)
		{
		}
	}
}
