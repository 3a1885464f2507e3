/*
 * Defines an empty class holding a nested enum that names the Windows registry root keys.
 */
namespace syrora.Setup
{
    public class INIRegistry
    {
        public INIRegistry()
        {
        }

        /// <summary>
        /// Members take implicit values 0 through 6 in the listed order.
        /// </summary>
        public enum ERegistryPossibleRoots : int
        {
            HKEY_CLASSES_ROOT,
            HKEY_CURRENT_CONFIG,
            HKEY_CURRENT_USER,
            HKEY_DYNDATA,
            HKEY_LOCAL_MACHINE,
            HKEY_PERFORMANCE_DATA,
            HKEY_USERS
        }
    }
}
