/*
 * Holds one local POS user row, built from the current row of a data reader with each column read
 * under the same name as its property. ReaderPropertyInformation lists the same ten properties in
 * the order the constructor reads them, for code that maps reader columns by property. FullName is
 * derived and appears in neither list.
 */
using System;
using System.Data;

using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.BusinessObjects.LiveLink
{
    /// <summary>
    /// A local POS user (tbLocalUsers row).
    /// </summary>
    [Serializable]
    public class Users : EntityBase
    {
        public long? UserId { get; set; }
        public string UserName { get; set; }
        public string UserPassword { get; set; }
        public long? EntityID { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string POSIDName { get; set; }
        public long? EmployeeId { get; set; }
        public string EmployeeNumber { get; set; }
        public string Fingerprint { get; set; }

        /// <summary>
        /// First and last name with one space between; either part may be missing.
        /// </summary>
        public string FullName
        {
            // string.Join turns a null part into an empty one, and Trim drops the spare space:
            // FirstName "Ann" with LastName null joins to "Ann " and trims to "Ann", while both
            // null give an empty string.
            get { return string.Join(" ", new[] { FirstName, LastName }).Trim(); }
        }

        public Users()
        {
        }

        public Users(IDataReader reader, bool closeAfterRead)
        {
            // Reads only the row the reader is on and never calls Read, so the caller must have
            // advanced it first; every value passes null as its default.
            UserId = DataHelper.TryGetValueFromReader<long?>(reader, "UserId", null);
            UserName = DataHelper.TryGetValueFromReader<string>(reader, "UserName", null);
            UserPassword = DataHelper.TryGetValueFromReader<string>(reader, "UserPassword", null);
            EntityID = DataHelper.TryGetValueFromReader<long?>(reader, "EntityID", null);
            FirstName = DataHelper.TryGetValueFromReader<string>(reader, "FirstName", null);
            LastName = DataHelper.TryGetValueFromReader<string>(reader, "LastName", null);
            POSIDName = DataHelper.TryGetValueFromReader<string>(reader, "POSIDName", null);
            EmployeeId = DataHelper.TryGetValueFromReader<long?>(reader, "EmployeeId", null);
            EmployeeNumber = DataHelper.TryGetValueFromReader<string>(reader, "EmployeeNumber", null);
            Fingerprint = DataHelper.TryGetValueFromReader<string>(reader, "Fingerprint", null);

            // With closeAfterRead true, as the one-argument constructor passes, the reader is
            // closed after this single row, so that form only suits a reader of one user.
            if (closeAfterRead)
                reader.Close();
        }

        public Users(IDataReader reader)
            : this(reader, true)
        {
        }

        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            var propertyInfoCollection = new PropertyInfoCollection();
            // Each name must match a property exactly, because Type.GetProperty returns null for a
            // name it does not find.
            foreach (var name in new[] { "UserId", "UserName", "UserPassword", "EntityID", "FirstName", "LastName", "POSIDName", "EmployeeId", "EmployeeNumber", "Fingerprint" })
                propertyInfoCollection.Add(typeof(Users).GetProperty(name));
            return propertyInfoCollection;
        }
    }
}
