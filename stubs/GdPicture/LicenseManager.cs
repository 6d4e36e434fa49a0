// Stands in for the GdPicture imaging/PDF SDK: its licence registration. The code hands it its keys and
// reads no answer; in the stand-in nothing is gated by a key, so the key is only kept.
namespace GdPicture
{
    public class LicenseManager
    {
        internal string Key { get; private set; }

        public void RegisterKEY(string key)
        {
            Key = key;
        }
    }
}
