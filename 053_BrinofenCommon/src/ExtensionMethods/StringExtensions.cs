/*
 * Extension helpers for strings: a null default, a Y/N check, a whitespace check, and a 32-bit
 * hash built by packing character pairs into ints.
 */
using System;
using System.Collections.Generic;

namespace Brinofen.Common.ExtensionMethods
{
    public static class StringExtensions
    {
        public static string IsNull(this string input, string defaultValue)
        {
            return input == null ?  defaultValue : input;
        }

        /// <summary>
        /// Chunk 0 goes into hash1 and chunk 1 into hash2, four characters per pass. For "abcde"
        /// the chunks are [ab, cd, e]: the first pass mixes ab and cd, and the second mixes e into
        /// hash1, then breaks. An empty string returns the seeds combined, and null throws inside
        /// StringToIntList.
        /// </summary>
        public static int GetHashCode32(this string value)
        {
            uint hash1 = (352654597);
            uint hash2 = hash1;
            List<int> chunks = StringToIntList(value);
            for (int length = value.Length; length > 0; length -= 4)
            {
                hash1 = (uint)(((int)hash1 << 5) + (int)hash1 + ((int)hash1 >> 27) ^ chunks[0]);
                if(length > 2 )
                {
                    hash2 = (uint)(((int)hash2 << 5) + (int)hash2 + ((int)hash2 >> 27) ^ chunks[1]);
                    chunks.RemoveRange(0, 2);
                }
                else
                    break;
            }
            return (int)hash1 + (int)hash2 * 1566083941;
        }

        private static List<int> StringToIntList(string s)
        {
            List<int> result = new List<int>();
            char[] chars = s.ToCharArray();
            int index = 0;
            while (index < s.Length)
            {
                // Two characters per int, the second in the high 16 bits; an odd final character
                // stands alone.
                if (index < s.Length - 1)
                    result.Add(((int)chars[index + 1] << 16) + (int)chars[index]);
                else
                    result.Add((int)chars[index]);
                index += 2;
            }
            return result;
        }

        public static bool IsYesNo(this string value)
        {
            if (string.IsNullOrEmpty(value))
                return false;
            var preval = value.ToUpper();
            return (preval == "Y" || preval == "N");
        }

        /// <summary>
        /// An empty string returns true.
        /// </summary>
        public static bool IsWhiteSpaceOnly(this string value)
        {
            for (int i = 0; i < value.Length; i++)
            {
                if (!Char.IsWhiteSpace(value[i]))
                {
                    return false;
                }
            }
            return true;
        }
    }
}
