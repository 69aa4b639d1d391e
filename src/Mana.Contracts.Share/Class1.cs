/*
 * An empty public class in this namespace, declaring no members.
 */
namespace Mana.Contracts.Share
{
    public class Class1
    {
    }
}
