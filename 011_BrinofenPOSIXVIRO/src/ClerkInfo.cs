/*
 * Holds one clerk's name, kept against a clerk id and a business day.
 */
using System;

namespace Brinofen.POS.IXVIRO
{
    class ClerkInfo
    {
        public string Name { get; set; }
        public int ClerkId { get; set; }
        public DateTime BusinessDay { get; set; }
    }
}
