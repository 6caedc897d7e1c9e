/*
 * Names a frame range, StartFrame to EndFrame, that TargetedPictureBox plays while its tagValue
 * equals Value; Loop makes playback restart at StartFrame after EndFrame.
 */
using System;

namespace MeldeNor.HMI.Imaging {
   [Serializable]
   public class ImageTarget {
      public int StartFrame;
      public int EndFrame;
      public string Value;
      public bool Loop;

      public ImageTarget(int startFrame, int endFrame, string value, bool loop = false) {
         if (value == null) throw new ArgumentNullException(nameof(value));
         StartFrame = startFrame;
         EndFrame = endFrame;
         Value = value;
         Loop = loop;
      }
   }
}
