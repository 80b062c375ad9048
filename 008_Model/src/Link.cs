/*
 * Holds a link's address, description, web-formatted address and a web-link flag.
 */
namespace Model
{
    public class Link
    {
        public bool WebLink { get; set; }
        public string Address { get; set; }
        public string AddressDescription { get; set; }
        public string WebFormattedAddress { get; set; }

    }
}
