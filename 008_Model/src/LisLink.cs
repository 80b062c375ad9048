/*
 * Holds one link that belongs to an entry: its id, web flag, sequence number, address and
 * description. LisEntry keeps a list of these.
 */
using System;

namespace Model
{
    public class LisLink
    {
        #region Methods


        public LisLink()
        {
        }

        /// <summary>
        /// Sets all five properties in parameter order; SequenceNumber is stored as given, with no
        /// check for duplicates or ordering.
        /// </summary>
        public LisLink(
            Int32 linkId, 
            bool webLink, 
            Int32 sequenceNumber, 
            string address, 
            string addressDescription)
        {
           LinkId = linkId;
           WebLink = webLink;
           SequenceNumber = sequenceNumber;
           Address = address;
           AddressDescription = addressDescription;
        }


        #endregion

        #region Properties


        public Int32 LinkId { get; set; }
        public bool WebLink { get; set; }
        public Int32 SequenceNumber { get; set; }
        public string Address { get; set; }
        public string AddressDescription { get; set; }


        #endregion

    }
}
