using System;

namespace DorsaTia {

/*
  This event is raised when the connection with the remote database is dropped or restored.
  We need to adjust the end-user's options accordingly, to maintain data integrity.
 */

 public delegate void OnlineStateChangedEventHandler(Object sender, OnlineStateChangedEventArgs e);

}
