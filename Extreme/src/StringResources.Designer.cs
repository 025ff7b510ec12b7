namespace Extreme
{
	/// <summary>
	///   Looks up localized strings.
	/// </summary>
	internal static class StringResources {
		
		private static global::System.Resources.ResourceManager resourceManager = new global::System.Resources.ResourceManager("Extreme.BBB", global::System.Reflection.Assembly.GetExecutingAssembly());
		
		/// <summary>
		///   Looks up a localized string for the current thread's CurrentUICulture. Where the
		///   resource table is missing, the name itself is returned.
		/// </summary>
		public static string GetString(string name) {
			try {
				return resourceManager.GetString(name, global::System.Globalization.CultureInfo.CurrentUICulture);
			}
			catch (global::System.Resources.MissingManifestResourceException) {
				return name;
			}
		}
	}
}
