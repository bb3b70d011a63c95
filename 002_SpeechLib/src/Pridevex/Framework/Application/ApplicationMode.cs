/*
 * Names two application modes: Console has the implicit value 0 and GUI has the value 1.
 */
namespace Pridevex.Framework.Application;

public enum ApplicationMode
{
    Console,
    GUI
}
