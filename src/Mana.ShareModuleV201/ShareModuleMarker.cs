/*
 * Declares an empty public class with no members in this namespace.
 */
namespace Mana.ShareModuleV201
{
    public class ShareModuleMarker
    {
    }
}
