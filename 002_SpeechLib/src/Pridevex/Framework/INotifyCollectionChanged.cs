/*
 * Declares a single CollectionChanged event whose handlers receive
 * NotifyCollectionChangedEventArgs through the standard generic EventHandler delegate.
 */
using System;

namespace Pridevex.Framework;

public interface INotifyCollectionChanged
{
    event EventHandler<NotifyCollectionChangedEventArgs> CollectionChanged;
}
