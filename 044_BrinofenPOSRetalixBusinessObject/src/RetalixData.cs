/*
 * Holds one batch's site number, batch ID and date, copied once from a RetalixRecordInfo in the
 * constructor, together with a dictionary that maps each line to a list of lines.
 */
using System;
using System.Collections.Generic;
using Brinofen.POS.Retalix.BusinessObjects.Interfaces;

namespace Brinofen.POS.Retalix.BusinessObjects
{
    public class RetalixData
    {
        #region Fields
        Dictionary<IRetalixLine, List<IRetalixLine>> _translatedData;

        private int _siteNumber;
        private int _batchID;
        private DateTime _batchDate;

        /// <summary>
        /// The getter hands out the dictionary itself, so callers add and read entries through it;
        /// only the reference cannot be replaced.
        /// </summary>
        public Dictionary<IRetalixLine, List<IRetalixLine>> TranslatedData
        {
            get { return _translatedData; }
        }

        public int SiteNumber
        {
            get { return _siteNumber; }
        }
        public int BatchID
        {
            get { return _batchID; }
        }
        public DateTime BatchDate
        {
            get { return _batchDate; }
        }
        #endregion

        #region Constructors
        /// <summary>
        /// Starts with an empty dictionary, so TranslatedData is never null after construction.
        /// </summary>
        public RetalixData(RetalixRecordInfo info)
        {
            _siteNumber = info.SiteNumber;
            _batchID = info.BatchID;
            _batchDate = info.BatchDate;

            //initialize the translated data object
            _translatedData = new Dictionary<IRetalixLine, List<IRetalixLine>>();
        }
        #endregion
    }
}
