/*
 * Event data that carries only which kind of collection change happened.
 */
using System;

namespace Pridevex.Framework
{
	public class NotifyCollectionChangedEventArgs : EventArgs
	{
		public NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction action)
		{
			Action = action;
		}
		public NotifyCollectionChangedAction Action { get; private set; }
	}
}
