/*
 * Reads a local user by POS id and writes local user rows and fingerprints through the LocalUsers
 * data class.
 */
namespace Brinofen.Services.LiveLink
{
    using System;
    using System.Data;

	using Brinofen.BusinessObjects.LiveLink;
	using Brinofen.Data.LiveLink;
	using RENVATEC.Utilities;
    
    /// <summary>
    /// Summary Description: Holds all CRUD wrappers and business logic (if required) for the LocalUsers object
	/// </summary>
    public class LocalUserService
	{
		public static Users GetUserByPosid(String posID)
		{
			Users Users = null;

			using (IDataReader reader = LocalUsers.GetUserByPOSID_Reader(posID))
			{
				// Only the first row is used; when there are no rows the method returns null.
				if (reader.Read())
					Users = new Users(reader);
			}

			return Users;		
		}


		public static Int32 InsertLocalUsers(Int64? userId, String userName, String userPassword, Int64? entityID, String firstName, String lastName, String pOSIDName, Int64? employeeId, String employeeNumber, String fingerprint)
	    {
		    return LocalUsers.InsertLocalUsers(userId, userName, userPassword, entityID, firstName, lastName, pOSIDName, employeeId, employeeNumber, fingerprint);
	    }

	    
		public static void UpdateLocalUserFingerprint(Int64? userId, String fingerprint)
		{
		    // A null id makes this a silent no-op, and no data call is made.
		    if (!userId.HasValue)
		        return;

		    LocalUsers.UpdateUserFingerprint(userId.Value, fingerprint);
		}
	}
}
