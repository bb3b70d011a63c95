/*
 * Lists five kinds of collection change with fixed explicit values, from Add at 0 to Reset at 4.
 */
namespace Pridevex.Framework;

public enum NotifyCollectionChangedAction
{
    Add = 0,
    Remove = 1,
    Replace = 2,
    Move = 3,
    Reset = 4,
}
