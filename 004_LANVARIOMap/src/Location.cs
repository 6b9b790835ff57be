/*
 * Plain settable container for a map point's coordinates, address text and zoom flag, with no
 * validation.
 */
namespace LANVARIO.Map
{
    public class Location
    {
        public double Latitude { get; set; }
        public double Logitude { get; set; }
        public string Address { get; set; }
        public bool Zoom { get; set; }
    }
}
