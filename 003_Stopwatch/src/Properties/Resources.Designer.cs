namespace Stopwatch.Properties
{
	/// <summary>
	/// A strongly-typed resource class for Properties/Resources.resx.
	/// </summary>
	internal class Resources
	{
		private static System.Resources.ResourceManager resourceMan;

		internal static System.Resources.ResourceManager ResourceManager
		{
			get
			{
				if (resourceMan == null)
					resourceMan = new System.Resources.ResourceManager("Stopwatch.Properties.Resources", typeof(Resources).Assembly);
				return resourceMan;
			}
		}

		/// <summary>
		/// The version that mainForm appends to its title.
		/// </summary>
		internal static string fgVersion
		{
			get
			{
				return ResourceManager.GetString("fgVersion");
			}
		}
	}
}
