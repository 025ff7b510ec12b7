namespace Extreme
{
	/// <summary>
	///   Looks up localized strings.
	/// </summary>
	internal static class StringResources {
		
		private static global::System.Resources.ResourceManager resourceManager = new global::System.Resources.ResourceManager("Extreme.BBB", global::System.Reflection.Assembly.GetExecutingAssembly());
		
		/// <summary>
		///   Looks up a localized string for the current thread's CurrentUICulture.
		/// </summary>
		public static string GetString(string name) {
			return resourceManager.GetString(name, global::System.Globalization.CultureInfo.CurrentUICulture);
		}
	}
}
