/*
 * Holds one index entry's text together with its numeric identifier.
 */
using System;

namespace Model
{
    public class LisIndex
    {

        #region Properties


        public Int32 IndexId { get; set; }
        public string IndexEntry { get; set; }


        #endregion

    }
}
