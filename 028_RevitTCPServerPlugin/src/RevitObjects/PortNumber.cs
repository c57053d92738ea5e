/*
 * Wraps one integer as the Number attribute of a PortNumber root element.
 */
using System.Xml.Serialization;

namespace RevitObjects
{
    [XmlRoot("PortNumber")]
    public class PortNumber
    {
        [XmlAttribute("Number")]
        public int number;

        public PortNumber() { }

        public PortNumber(int number)
        {
            this.number = number;
        }
    }
}
