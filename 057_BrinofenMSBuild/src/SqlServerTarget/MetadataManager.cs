/*
 * Loads the MD5 of the newest change-control row for each script in the target database into a
 * list of strings. Access goes through a lazily created single instance guarded by a lock. The
 * first GetInstance call runs the query, and ClearInstance drops the instance so that the next
 * call reads the table again.
 */
using System.Collections.Generic;
using Brinofen.MSBuild.Data;

namespace Brinofen.MSBuild.SqlServerTarget {
	internal class MetadataManager {
		private static MetadataManager _instance;
	    private static readonly object LockObj = new object();
	    /// <summary>
	    /// The join keeps only the max(id) row per scriptname, so each script contributes one row:
	    /// its latest, with results ordered by script name.
	    /// </summary>
	    private const string QryFetchMetaData = "select scriptname, md5, rundate from __SqlVersion_ChangeControl metdata join" +
                                                    "    (select max(id) id from __SqlVersion_ChangeControl" +
                                                    "    group by scriptname) scripts" +
                                                    "    on metdata.id=scripts.id" +
                                                    "    order by scriptname";

		public static MetadataManager GetInstance() {
			lock (LockObj) {
				return _instance ?? (_instance = new MetadataManager());
			}
		}

		internal static void ClearInstance() {
			lock (LockObj) {
				_instance = null;
			}
		}

        private MetadataManager() {
            GetMetaData();
        }

        public List<string> MetaSnapshot { get; set; }
        private void GetMetaData() {
            MetaSnapshot = new List<string>();
            
            using(var conn = DataAccess.CreateDbConnection()){
                using(var reader = DataAccess.ExcecuteQuery(QryFetchMetaData,conn)) {
                    while (reader.Read()){
						// Column 1 is md5, so the snapshot holds hashes only, not script names or
						// run dates.
						MetaSnapshot.Add(reader.GetString(1));
                    }
                }
            }
        }
        
		
	}
}
