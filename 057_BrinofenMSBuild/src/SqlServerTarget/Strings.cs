using System;

namespace Brinofen.MSBuild.SqlServerTarget {
	using System.Text.RegularExpressions;
	using System.Collections.Specialized;
	using System.Collections;
	using System.Security.Cryptography;
	using System.Xml.Serialization;
	using System.Collections.Generic;

	public static class Strings {

		#region [     Public methods:     ]																		
		/// <summary>
		/// Creates a delimited string of name value pairs.
		/// </summary>
		/// <param name="delimiter">Character used to delimit the name value pairs.</param>
		/// <param name="nameValueCollection">NameValueCollection object containing the name value pairs.</param>	
		public static string UnParseNameValueString(string delimiter, NameValueCollection nameValueCollection) {
			// GetKey(i) and the indexer are read by position; the enumerator only controls how
			// many times the loop runs.
			IEnumerator nve = nameValueCollection.GetEnumerator();
			Hashtable hashTable = new Hashtable();

			if(nameValueCollection.HasKeys()) {
				int i = 0;
				while(nve.MoveNext()) 
				{
					// Entries with a null key are dropped, because a Hashtable cannot hold a null
					// key.
					if(nameValueCollection.GetKey(i) != null)
						hashTable.Add(nameValueCollection.GetKey(i), nameValueCollection[i]);
					i++;
				}
				// The pairs come out in Hashtable order, so their order is not defined.
				return UnParseNameValueString(delimiter, hashTable,  "{0}={1}");	
			}
			return string.Empty;
		}
		/// <summary>
		/// Creates a delimited string of name value pairs. 
		/// This overload uses the format specifier {0}={1}.
		/// </summary>
		/// <param name="delimiter">Character used to delimit the name value pairs.</param>
		/// <param name="dic">IDictionary object containing the name value pairs.</param>
		/// <remarks>
		/// Dictionary entries with Null values are replaced by the string Null. 
		/// Dictionary entires with DBNull values are replaced with the string DBNull.
		/// </remarks>
		public static string UnParseNameValueString(string delimiter, IDictionary dic) {            
			return UnParseNameValueString(delimiter, dic, "{0}={1}", false, null);
		}

		/// <summary>
		/// Creates a delimited string of name value pairs 
		/// using the specified format overwriting default, Dictionary entries with Null values are replaced by the string Null - 
		/// Dictionary entires with DBNull values are replaced with the string DBNull.
		/// </summary>
		/// <param name="delimiter">Character used to delimit the name value pairs.</param>
		/// <param name="dic">IDictionary object containing the name value pairs.</param>
		/// <param name="format">Format to be used when concatenating name/value pairs.  Defaults to {0}={1}.</param>
		/// <param name="sort">True if sorting is needed; false otherwise.</param>
		/// <param name="comparer">IComparer to use to define the sorting.  Default comparer is Comparer.Default.</param>
		public static string UnParseNameValueString(string delimiter, IDictionary dic, 
			string format, bool sort, IComparer comparer) {
			string retVal = string.Empty;
			if(dic != null) {
				// Null and DBNull values are written as the words "Null" and "DBNull", so they
				// cannot be told apart from those literal strings.
				string[] pairs = new string[dic.Count];
				int i = 0;
				// Copy the array
				object[] arr = new object[dic.Keys.Count];
				dic.Keys.CopyTo(arr, 0);
				// Test
				if(sort) Array.Sort(arr, comparer);
				// Enumerate over the array
				foreach(object key in arr) {
					object val = dic[key];
					if(val == null) {
						val = "Null";
					}
					else if(val == System.DBNull.Value) {
						val = "DBNull";
					}
					// Example: key "a", value 1 and format "{0}={1}" give "a=1".
					pairs[i] = string.Format(format, key, val);
					i++;
				}
				return string.Join(delimiter, pairs);
			}
			return retVal;
		}

		public static string UnParseNameValueString(string delimiter, IDictionary dic, string format) {
			return UnParseNameValueString(delimiter, dic, format, false, null);			
		}


		/// <summary>
		/// Reverses UnPareseNameValuString; given input data such as "x=y;a=b;"
		/// delimiter=';' and names=('x','a') will ruturn a 
		/// hastable, keys: {x,a} having values {y,b}
		/// </summary>
		/// <param name="delimiter">Separates name/value pairs</param>
		/// <param name="data">string of name/value replated data</param>
		/// <param name="names">array of expected names</param>
		public static Dictionary<String, String> ParseNameValueString(char delimiter, string data, 
			string[] names) {
            var retVal = new Dictionary<string, string>();

			//If it finds a value '\;' - which it might as data it replaces it with a control character.
			if (data.IndexOf(@"\" +  delimiter ) >= 0 ) {
				// An escaped delimiter such as "\;" is swapped for char 146 so Split leaves it
				// inside its value; the delimiter is put back in each matched value.
				data = data.Replace(@"\" + delimiter, (char)146 + "");
			}
			string[] pairs = data.Split(delimiter);

			foreach(string n in names) {
				bool found = false;
				for(int i = 0; i < pairs.Length; i++) {
					// The name goes into the pattern unescaped, so regex metacharacters in a name
					// change the match. Matching ignores case, and the trailing \s* sits after a
					// greedy group, so trailing spaces stay in the value.
					Regex rx =new Regex(@"^\s*" + n + @"\s*=\s*(.+)\s*", RegexOptions.IgnoreCase);
					Match m = rx.Match(pairs[i]);
					if(m.Success) {
						object val = m.Groups[1].Value.Replace((char)146, delimiter);
						// If a name appears twice, Add throws on the second match.
						retVal.Add(n,val.ToString());
						found = true;
					}
				}
				// Missing names map to an empty string rather than being absent, so callers can
				// index without checking.
				if(!found) 
					retVal.Add(n, string.Empty);
			}
			return retVal;
		}

		public static string StripNonAlpha(string input) {
			string retval = input;
			// Example: "a1-b" becomes "ab".
			Regex rx1 = new Regex(@"[^A-Za-z]*");
			retval = rx1.Replace(input, "");
			return retval;
		}

		#endregion
	}

}
