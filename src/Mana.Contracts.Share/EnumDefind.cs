/*
 * An empty internal class, visible only inside this assembly, with no members.
 */
namespace Mana.Contracts.Share
{
    class EnumDefind
    {
    }
}
