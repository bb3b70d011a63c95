/*
 * Declares a disposable contract whose Initialize takes an ApplicationMode and whose read-only
 * property exposes a mode.
 */
using System;

namespace Pridevex.Framework.Application;

public interface IControllerManager : IDisposable
{
    void Initialize(ApplicationMode applicationMode);
    ApplicationMode ApplicationMode { get; }
}
