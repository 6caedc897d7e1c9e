/*
 * Handler signature for collection change notifications, receiving the sender and the change
 * arguments.
 */
using System;

namespace DorsaTia {

 public delegate void CollectionChangedEventHandler(Object sender, CollectionChangedEventArgs e);

}
