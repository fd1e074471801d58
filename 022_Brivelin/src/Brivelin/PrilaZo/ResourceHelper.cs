using System;
using System.Text;
using System.Reflection;
using System.Resources;

namespace Brivelin.PrilaZo
{
	/// <summary>
	/// A simple class to retrieve information from resource files.
	/// </summary>
	public sealed class ResourceHelper
	{
		// static ctor
		static ResourceHelper()
		{
			// Get the Resource Managers.
			stringResources =
				new ResourceManager( 
					Strings.Model.L(4353),
					System.Reflection.Assembly.GetExecutingAssembly() );

			// Both managers read from the executing assembly's embedded resources.
			guidResources = 
				new ResourceManager(
					Strings.Model.L(4420),
					System.Reflection.Assembly.GetExecutingAssembly() );
		}

        /// <summary>
        /// Gets a string from the resource database.
        /// </summary>
        /// <param name="name">The name of the string to retrieve.</param>
        /// <returns>The string from the resource database.</returns>
		public static string GetString( string name )
		{
			// Returns null when no resource has that name.
			// The string resources are not in the sources: without them the name comes back.
			try { return ( stringResources.GetString( name ) ); }
			catch ( MissingManifestResourceException ) { return ( name ); }
		}

        public static Guid GetGuid( string guidName )
        {
            // Throws if the resource is missing or is not in a valid GUID format.
            return (new Guid( guidResources.GetString( guidName ) ) );
        }


		static ResourceManager stringResources;
		static ResourceManager guidResources;
	}
}
