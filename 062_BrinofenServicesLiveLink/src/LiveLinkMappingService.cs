namespace Brinofen.Services.LiveLink
{
    using System;
    using System.Data;

	using Brinofen.BusinessObjects.LiveLink;
	using RENVATEC.Utilities;
    
    /// <summary>
    /// Summary Description: Holds all CRUD wrappers and business logic (if required) for the LiveLinkMapping object
	/// </summary>
    public class LiveLinkMappingService
	{
		/// <summary>
		/// Returns null when no mapping matches the type and code; only the first row read is used.
		/// </summary>
		public static LiveLinkMapping GetMapping(String type, String code)
		{
			LiveLinkMapping liveLinkMapping = null;

			using (IDataReader reader = Brinofen.Data.LiveLink.LiveLinkMapping.GetMapping_Reader(type, code))
			{
				if (reader.Read())
					liveLinkMapping = new LiveLinkMapping(reader);
			}

			return liveLinkMapping;		
		}


		/// <summary>
		/// False when the data layer reports zero or fewer rows affected.
		/// </summary>
		public static Boolean SaveMapping(String type, String code, String name, String category)
		{
			if (Brinofen.Data.LiveLink.LiveLinkMapping.SaveMapping(type, code, name, category) <= 0)
				return false;

			return true;
		}
	}
}
